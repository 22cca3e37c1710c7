<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC840010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC840010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AddBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DeleteBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.Export2ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.eMailRulersGridControl = New DevExpress.XtraGrid.GridControl()
        Me.eMailRulersGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eMailRulersGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.eMailRulersGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AddBarButtonItem, Me.EditBarButtonItem, Me.DeleteBarButtonItem, Me.SearchBarButtonItem, Me.PreviewBarButtonItem, Me.Export2ExcelBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 14
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.eMailRulersGridControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Configuracion de Reglas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AddBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.DeleteBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "ABC"
        '
        'AddBarButtonItem
        '
        Me.AddBarButtonItem.Caption = "Agregar"
        Me.AddBarButtonItem.Id = 8
        Me.AddBarButtonItem.LargeImageIndex = 8
        Me.AddBarButtonItem.Name = "AddBarButtonItem"
        '
        'EditBarButtonItem
        '
        Me.EditBarButtonItem.Caption = "Editar"
        Me.EditBarButtonItem.Id = 9
        Me.EditBarButtonItem.LargeImageIndex = 9
        Me.EditBarButtonItem.Name = "EditBarButtonItem"
        '
        'DeleteBarButtonItem
        '
        Me.DeleteBarButtonItem.Caption = "Eliminar"
        Me.DeleteBarButtonItem.Id = 10
        Me.DeleteBarButtonItem.LargeImageIndex = 2
        Me.DeleteBarButtonItem.Name = "DeleteBarButtonItem"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.Export2ExcelBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Vista Previa"
        Me.PreviewBarButtonItem.Id = 12
        Me.PreviewBarButtonItem.LargeImageIndex = 4
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'Export2ExcelBarButtonItem
        '
        Me.Export2ExcelBarButtonItem.Caption = "Eportar a Excel"
        Me.Export2ExcelBarButtonItem.Id = 13
        Me.Export2ExcelBarButtonItem.LargeImageIndex = 3
        Me.Export2ExcelBarButtonItem.Name = "Export2ExcelBarButtonItem"
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 11
        Me.SearchBarButtonItem.LargeImageIndex = 6
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'eMailRulersGridControl
        '
        Me.eMailRulersGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eMailRulersGridControl.Location = New System.Drawing.Point(0, 0)
        Me.eMailRulersGridControl.MainView = Me.eMailRulersGridView
        Me.eMailRulersGridControl.MenuManager = Me.RibbonControl
        Me.eMailRulersGridControl.Name = "eMailRulersGridControl"
        Me.eMailRulersGridControl.Size = New System.Drawing.Size(780, 417)
        Me.eMailRulersGridControl.TabIndex = 0
        Me.eMailRulersGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.eMailRulersGridView})
        '
        'eMailRulersGridView
        '
        Me.eMailRulersGridView.GridControl = Me.eMailRulersGridControl
        Me.eMailRulersGridView.GroupPanelText = "Arrastre una columna aqui para agrpar el grid por dicha columna."
        Me.eMailRulersGridView.Name = "eMailRulersGridView"
        Me.eMailRulersGridView.OptionsBehavior.ReadOnly = True
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Add.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Cancel.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Delete.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Excel.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "Printer.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "Save.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Search.png")
        Me.LargeImageCollection.Images.SetKeyName(7, "Email Edit 2.png")
        Me.LargeImageCollection.Images.SetKeyName(8, "Email New.png")
        Me.LargeImageCollection.Images.SetKeyName(9, "Email Edit.png")
        '
        'xFEC840010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC840010"
        Me.Text = "Reglas de envio de correo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eMailRulersGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.eMailRulersGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents AddBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents EditBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DeleteBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents Export2ExcelBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents eMailRulersGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents eMailRulersGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
End Class
