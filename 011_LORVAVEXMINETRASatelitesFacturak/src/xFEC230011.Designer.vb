<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC230011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC230011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.LargeImage = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RibbonPagePrincipal = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupOptions = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnAgregar = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnActivar = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnEliminar = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnCertfSAT = New DevExpress.XtraBars.BarButtonItem()
        Me.BarLargeButtonItemListadoSAT = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExportar = New DevExpress.XtraBars.BarButtonItem()
        Me.SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFrom = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnActive = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbtnAgregar, Me.bbtnActivar, Me.bbtnEliminar, Me.btnCertfSAT, Me.BarLargeButtonItemListadoSAT, Me.bbtnExportar, Me.PreviewBarButtonItem, Me.SearchBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImage
        Me.RibbonControl.MaxItemId = 16
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPagePrincipal})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'LargeImage
        '
        Me.LargeImage.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImage.ImageStream = CType(resources.GetObject("LargeImage.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImage.Images.SetKeyName(0, "Documents Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(1, "File Documents Check_32x32.png")
        Me.LargeImage.Images.SetKeyName(2, "Documents Delete_32x32.png")
        Me.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png")
        Me.LargeImage.Images.SetKeyName(4, "Cabinet 2 Add_32x32.png")
        Me.LargeImage.Images.SetKeyName(5, "Logout.png")
        Me.LargeImage.Images.SetKeyName(6, "Data 0 List.png")
        Me.LargeImage.Images.SetKeyName(7, "Help.png")
        Me.LargeImage.Images.SetKeyName(8, "Excel.png")
        Me.LargeImage.Images.SetKeyName(9, "Printer.png")
        Me.LargeImage.Images.SetKeyName(10, "Search.png")
        '
        'RibbonPagePrincipal
        '
        Me.RibbonPagePrincipal.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupOptions, Me.RibbonPageGroup2, Me.RibbonPageGroup1})
        Me.RibbonPagePrincipal.Name = "RibbonPagePrincipal"
        Me.RibbonPagePrincipal.Text = "Principal"
        '
        'RibbonPageGroupOptions
        '
        Me.RibbonPageGroupOptions.ItemLinks.Add(Me.bbtnAgregar)
        Me.RibbonPageGroupOptions.ItemLinks.Add(Me.bbtnActivar)
        Me.RibbonPageGroupOptions.ItemLinks.Add(Me.bbtnEliminar)
        Me.RibbonPageGroupOptions.Name = "RibbonPageGroupOptions"
        Me.RibbonPageGroupOptions.Text = "Opciones"
        '
        'bbtnAgregar
        '
        Me.bbtnAgregar.Caption = "Agregar"
        Me.bbtnAgregar.Id = 7
        Me.bbtnAgregar.LargeImageIndex = 0
        Me.bbtnAgregar.Name = "bbtnAgregar"
        ToolTipTitleItem1.Text = "Agregar Certificado"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Opción para agregar un certificado de Sello digital. Requiere el archivo con ext" &
    "ensión ""s.key"", "".cer"" y la contraseña de los SELLOS DIGITALES todos brindados por" &
    " el SAT."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Rallenia"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.bbtnAgregar.SuperTip = SuperToolTip1
        '
        'bbtnActivar
        '
        Me.bbtnActivar.Caption = "Activar/Desactivar"
        Me.bbtnActivar.Id = 8
        Me.bbtnActivar.LargeImageIndex = 1
        Me.bbtnActivar.Name = "bbtnActivar"
        ToolTipTitleItem3.Text = "Activar/Desactivar Sellos Digitales"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Opción para la activación o desactivación de sellos digitales que llegan a su fec" &
    "ha fin."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Rallenia"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.bbtnActivar.SuperTip = SuperToolTip2
        Me.bbtnActivar.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'bbtnEliminar
        '
        Me.bbtnEliminar.Caption = "Eliminar"
        Me.bbtnEliminar.Id = 9
        Me.bbtnEliminar.LargeImageIndex = 2
        Me.bbtnEliminar.Name = "bbtnEliminar"
        ToolTipTitleItem5.Text = "Eliminar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Eliminar un certificado inválido o que se encuentra caducado."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Rallenia"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.bbtnEliminar.SuperTip = SuperToolTip3
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnCertfSAT)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarLargeButtonItemListadoSAT)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Opciones SAT"
        '
        'btnCertfSAT
        '
        Me.btnCertfSAT.Caption = "Certificado SAT"
        Me.btnCertfSAT.Id = 10
        Me.btnCertfSAT.LargeImageIndex = 4
        Me.btnCertfSAT.Name = "btnCertfSAT"
        ToolTipTitleItem7.Text = "Certificados del SAT"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Opción para actualizar la lista de certificados de sellos digitales en el sistema" &
    "."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Rallenia"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.btnCertfSAT.SuperTip = SuperToolTip4
        '
        'BarLargeButtonItemListadoSAT
        '
        Me.BarLargeButtonItemListadoSAT.Caption = "Listado SAT"
        Me.BarLargeButtonItemListadoSAT.Id = 11
        Me.BarLargeButtonItemListadoSAT.LargeImageIndex = 6
        Me.BarLargeButtonItemListadoSAT.Name = "BarLargeButtonItemListadoSAT"
        ToolTipTitleItem9.Text = "Listado de Certificados Digitales"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Abre el módulo de listado de certificados de sellos digitales del SAT."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Rallenia"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.BarLargeButtonItemListadoSAT.SuperTip = SuperToolTip5
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.bbtnExportar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SearchBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Herramientas"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "VistaPrevia"
        Me.PreviewBarButtonItem.Id = 13
        Me.PreviewBarButtonItem.LargeImageIndex = 9
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'bbtnExportar
        '
        Me.bbtnExportar.Caption = "Exportar a Excel"
        Me.bbtnExportar.Id = 12
        Me.bbtnExportar.LargeImageIndex = 8
        Me.bbtnExportar.Name = "bbtnExportar"
        ToolTipTitleItem11.Text = "Exportar a Excel"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Manda a excel la vista actual."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Rallenia"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.bbtnExportar.SuperTip = SuperToolTip6
        '
        'SearchBarButtonItem
        '
        Me.SearchBarButtonItem.Caption = "Buscar"
        Me.SearchBarButtonItem.Id = 14
        Me.SearchBarButtonItem.LargeImageIndex = 10
        Me.SearchBarButtonItem.Name = "SearchBarButtonItem"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(782, 417)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnSerial, Me.GridColumnFrom, Me.GridColumnTo, Me.GridColumnActive})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsMenu.EnableFooterMenu = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "Id"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        Me.GridColumnId.Visible = True
        Me.GridColumnId.VisibleIndex = 0
        '
        'GridColumnSerial
        '
        Me.GridColumnSerial.Caption = "Serial"
        Me.GridColumnSerial.FieldName = "SerialNumber"
        Me.GridColumnSerial.Name = "GridColumnSerial"
        Me.GridColumnSerial.OptionsColumn.AllowEdit = False
        Me.GridColumnSerial.OptionsColumn.ReadOnly = True
        Me.GridColumnSerial.Visible = True
        Me.GridColumnSerial.VisibleIndex = 1
        '
        'GridColumnFrom
        '
        Me.GridColumnFrom.Caption = "Valido de :"
        Me.GridColumnFrom.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnFrom.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnFrom.FieldName = "ValidFrom"
        Me.GridColumnFrom.Name = "GridColumnFrom"
        Me.GridColumnFrom.OptionsColumn.AllowEdit = False
        Me.GridColumnFrom.OptionsColumn.ReadOnly = True
        Me.GridColumnFrom.Visible = True
        Me.GridColumnFrom.VisibleIndex = 2
        '
        'GridColumnTo
        '
        Me.GridColumnTo.Caption = "Valido hasta :"
        Me.GridColumnTo.DisplayFormat.FormatString = "dd/MM/yyyy"
        Me.GridColumnTo.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumnTo.FieldName = "ValidTo"
        Me.GridColumnTo.Name = "GridColumnTo"
        Me.GridColumnTo.OptionsColumn.AllowEdit = False
        Me.GridColumnTo.OptionsColumn.ReadOnly = True
        Me.GridColumnTo.Visible = True
        Me.GridColumnTo.VisibleIndex = 3
        '
        'GridColumnActive
        '
        Me.GridColumnActive.Caption = "Activo"
        Me.GridColumnActive.FieldName = "Active"
        Me.GridColumnActive.Name = "GridColumnActive"
        Me.GridColumnActive.OptionsColumn.AllowEdit = False
        Me.GridColumnActive.OptionsColumn.ReadOnly = True
        Me.GridColumnActive.Visible = True
        Me.GridColumnActive.VisibleIndex = 4
        '
        'xFEC230011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "xFEC230011"
        Me.Text = "Configuración de certificados de sellos digitales"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents LargeImage As DevExpress.Utils.ImageCollection
    Friend WithEvents bbtnAgregar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnActivar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnEliminar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnCertfSAT As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarLargeButtonItemListadoSAT As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbtnExportar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPagePrincipal As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupOptions As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerial As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFrom As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnActive As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PreviewBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SearchBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
