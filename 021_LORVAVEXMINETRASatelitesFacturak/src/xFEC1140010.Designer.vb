<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1140010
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1140010))
        Me.RibbonPageHerramientas = New DevExpress.XtraBars.Ribbon.RibbonPage
        Me.RibbonPageGroupOpciones = New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Me.BarButtonItemVisualizar = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItemModificar = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItemEliminar = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItemTimbrar = New DevExpress.XtraBars.BarButtonItem
        Me.GridControlPrePagos = New DevExpress.XtraGrid.GridControl
        Me.GridViewPrepagos = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnCuentaPago = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnFormaDePagoP = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnMonedaP = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnTipoCambioP = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumnMonto = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlPrePagos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewPrepagos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemModificar, Me.BarButtonItemEliminar, Me.BarButtonItemTimbrar, Me.BarButtonItemVisualizar})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPageHerramientas})
        Me.RibbonControl.Size = New System.Drawing.Size(1025, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControlPrePagos)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1025, 323)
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
        'RibbonPageHerramientas
        '
        Me.RibbonPageHerramientas.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupOpciones})
        Me.RibbonPageHerramientas.Name = "RibbonPageHerramientas"
        Me.RibbonPageHerramientas.Text = "Herramientas"
        '
        'RibbonPageGroupOpciones
        '
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemVisualizar)
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemModificar)
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemEliminar)
        Me.RibbonPageGroupOpciones.ItemLinks.Add(Me.BarButtonItemTimbrar)
        Me.RibbonPageGroupOpciones.Name = "RibbonPageGroupOpciones"
        Me.RibbonPageGroupOpciones.Text = "Opciones"
        '
        'BarButtonItemVisualizar
        '
        Me.BarButtonItemVisualizar.Caption = "Visualizar Pre-Pago"
        Me.BarButtonItemVisualizar.Id = 12
        Me.BarButtonItemVisualizar.ImageOptions.LargeImageIndex = 8
        Me.BarButtonItemVisualizar.Name = "BarButtonItemVisualizar"
        Me.BarButtonItemVisualizar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'BarButtonItemModificar
        '
        Me.BarButtonItemModificar.Caption = "Modificar"
        Me.BarButtonItemModificar.Id = 9
        Me.BarButtonItemModificar.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItemModificar.Name = "BarButtonItemModificar"
        Me.BarButtonItemModificar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        Me.BarButtonItemModificar.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'BarButtonItemEliminar
        '
        Me.BarButtonItemEliminar.Caption = "Eliminar"
        Me.BarButtonItemEliminar.Id = 10
        Me.BarButtonItemEliminar.ImageOptions.LargeImageIndex = 7
        Me.BarButtonItemEliminar.Name = "BarButtonItemEliminar"
        Me.BarButtonItemEliminar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'BarButtonItemTimbrar
        '
        Me.BarButtonItemTimbrar.Caption = "Timbrar"
        Me.BarButtonItemTimbrar.Id = 11
        Me.BarButtonItemTimbrar.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItemTimbrar.Name = "BarButtonItemTimbrar"
        Me.BarButtonItemTimbrar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'GridControlPrePagos
        '
        Me.GridControlPrePagos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControlPrePagos.Location = New System.Drawing.Point(0, 0)
        Me.GridControlPrePagos.MainView = Me.GridViewPrepagos
        Me.GridControlPrePagos.MenuManager = Me.RibbonControl
        Me.GridControlPrePagos.Name = "GridControlPrePagos"
        Me.GridControlPrePagos.Size = New System.Drawing.Size(1025, 323)
        Me.GridControlPrePagos.TabIndex = 0
        Me.GridControlPrePagos.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewPrepagos})
        '
        'GridViewPrepagos
        '
        Me.GridViewPrepagos.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn4, Me.GridColumn3, Me.GridColumn6, Me.GridColumn7, Me.GridColumnCuentaPago, Me.GridColumnFormaDePagoP, Me.GridColumnMonedaP, Me.GridColumnTipoCambioP, Me.GridColumnMonto})
        Me.GridViewPrepagos.GridControl = Me.GridControlPrePagos
        Me.GridViewPrepagos.Name = "GridViewPrepagos"
        Me.GridViewPrepagos.OptionsPrint.AutoWidth = False
        Me.GridViewPrepagos.OptionsView.ColumnAutoWidth = False
        Me.GridViewPrepagos.OptionsView.ShowFooter = True
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Id"
        Me.GridColumn1.FieldName = "Num_Doc"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 100
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Serie"
        Me.GridColumn2.FieldName = "FolioSeries"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        Me.GridColumn2.Width = 100
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "F.Elaboracion"
        Me.GridColumn3.FieldName = "Fecha"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 3
        Me.GridColumn3.Width = 100
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "RFC Receptor"
        Me.GridColumn6.FieldName = "RFC"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 4
        Me.GridColumn6.Width = 100
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Razon Social Receptor"
        Me.GridColumn7.FieldName = "RazonSocial"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 5
        Me.GridColumn7.Width = 350
        '
        'GridColumnCuentaPago
        '
        Me.GridColumnCuentaPago.Caption = "Cuenta Pago"
        Me.GridColumnCuentaPago.FieldName = "CuentaPago"
        Me.GridColumnCuentaPago.Name = "GridColumnCuentaPago"
        Me.GridColumnCuentaPago.OptionsColumn.AllowEdit = False
        Me.GridColumnCuentaPago.Visible = True
        Me.GridColumnCuentaPago.VisibleIndex = 6
        Me.GridColumnCuentaPago.Width = 100
        '
        'GridColumnFormaDePagoP
        '
        Me.GridColumnFormaDePagoP.Caption = "Forma de Pago"
        Me.GridColumnFormaDePagoP.FieldName = "FormaDePagoP"
        Me.GridColumnFormaDePagoP.Name = "GridColumnFormaDePagoP"
        Me.GridColumnFormaDePagoP.OptionsColumn.AllowEdit = False
        Me.GridColumnFormaDePagoP.Visible = True
        Me.GridColumnFormaDePagoP.VisibleIndex = 7
        Me.GridColumnFormaDePagoP.Width = 100
        '
        'GridColumnMonedaP
        '
        Me.GridColumnMonedaP.Caption = "Moneda"
        Me.GridColumnMonedaP.FieldName = "MonedaP"
        Me.GridColumnMonedaP.Name = "GridColumnMonedaP"
        Me.GridColumnMonedaP.OptionsColumn.AllowEdit = False
        Me.GridColumnMonedaP.Visible = True
        Me.GridColumnMonedaP.VisibleIndex = 8
        Me.GridColumnMonedaP.Width = 100
        '
        'GridColumnTipoCambioP
        '
        Me.GridColumnTipoCambioP.Caption = "Tipo de cambio"
        Me.GridColumnTipoCambioP.FieldName = "TipoDeCambioP"
        Me.GridColumnTipoCambioP.Name = "GridColumnTipoCambioP"
        Me.GridColumnTipoCambioP.OptionsColumn.AllowEdit = False
        Me.GridColumnTipoCambioP.Visible = True
        Me.GridColumnTipoCambioP.VisibleIndex = 9
        Me.GridColumnTipoCambioP.Width = 100
        '
        'GridColumnMonto
        '
        Me.GridColumnMonto.Caption = "Total"
        Me.GridColumnMonto.DisplayFormat.FormatString = "c2"
        Me.GridColumnMonto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumnMonto.FieldName = "Monto"
        Me.GridColumnMonto.Name = "GridColumnMonto"
        Me.GridColumnMonto.OptionsColumn.AllowEdit = False
        Me.GridColumnMonto.Visible = True
        Me.GridColumnMonto.VisibleIndex = 10
        Me.GridColumnMonto.Width = 100
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "NoDeControl"
        Me.GridColumn4.FieldName = "NoControl"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Timbrar32x32.png")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.AddIcon, "AddIcon", GetType(My.Resources.Resources), 3)
        Me.ImageCollection1.Images.SetKeyName(3, "AddIcon")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.CollapeRigthIcon24x24, "CollapeRigthIcon24x24", GetType(My.Resources.Resources), 4)
        Me.ImageCollection1.Images.SetKeyName(4, "CollapeRigthIcon24x24")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.DelIcon, "DelIcon", GetType(My.Resources.Resources), 5)
        Me.ImageCollection1.Images.SetKeyName(5, "DelIcon")
        Me.ImageCollection1.InsertImage(My.Resources.Resources.draw_24, "draw_24", GetType(My.Resources.Resources), 6)
        Me.ImageCollection1.Images.SetKeyName(6, "draw_24")
        Me.ImageCollection1.Images.SetKeyName(7, "cancel_32x32.png")
        Me.ImageCollection1.Images.SetKeyName(8, "Document 2 Search.png")
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(437, 167)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 5
        Me.XtraProgressControl1.Value = 0
        Me.XtraProgressControl1.Visible = False
        '
        'xFEC1140010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1025, 484)
        Me.Controls.Add(Me.XtraProgressControl1)
        Me.Name = "xFEC1140010"
        Me.Text = "Prepagos Pendientes X Emitir"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        Me.Controls.SetChildIndex(Me.XtraProgressControl1, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlPrePagos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewPrepagos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BarButtonItemModificar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemEliminar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItemTimbrar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageHerramientas As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroupOpciones As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents GridControlPrePagos As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridViewPrepagos As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnCuentaPago As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFormaDePagoP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonedaP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipoCambioP As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnMonto As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents XtraProgressControl1 As LORVAVEX.MINETRA.WinForms.XtraProgressControl
    Friend WithEvents BarButtonItemVisualizar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
End Class
