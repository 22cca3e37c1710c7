<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFEC1020010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFEC1020010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.AgregarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.EditarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.BorrarBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.DocsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImpsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ComplementoGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComplementoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NUM_DOCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FechaPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FormaDePagoPGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.MonedaPGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCambioPGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MontoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumOperacionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RfcEmisorCtaOrdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NomBancoOrdExtGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CtaOrdenanteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RfcEmisorCtaBenGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CtaBeneficiarioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCadPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CertPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CadPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SelloPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.AgregarBarButtonItem, Me.EditarBarButtonItem, Me.BorrarBarButtonItem, Me.DocsBarButtonItem, Me.ImpsBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ComplementoGridControl)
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
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3, Me.RibbonPageGroup4})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Opciones"
        '
        'AgregarBarButtonItem
        '
        Me.AgregarBarButtonItem.Caption = "Agregar"
        Me.AgregarBarButtonItem.Id = 9
        Me.AgregarBarButtonItem.LargeImageIndex = 2
        Me.AgregarBarButtonItem.Name = "AgregarBarButtonItem"
        ToolTipTitleItem2.Text = "Agregar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Agrega la informacion de una nueva contabilidad de entidad."
        ToolTipTitleItem3.LeftIndent = 6
        ToolTipTitleItem3.Text = "Northbrook Systems"
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        Me.AgregarBarButtonItem.SuperTip = SuperToolTip2
        '
        'EditarBarButtonItem
        '
        Me.EditarBarButtonItem.Caption = "Editar"
        Me.EditarBarButtonItem.Id = 10
        Me.EditarBarButtonItem.LargeImageIndex = 4
        Me.EditarBarButtonItem.Name = "EditarBarButtonItem"
        ToolTipTitleItem4.Text = "Editar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Editar la configuración de una contabilidad de entidad."
        ToolTipTitleItem5.LeftIndent = 6
        ToolTipTitleItem5.Text = "Northbrook Systems"
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        Me.EditarBarButtonItem.SuperTip = SuperToolTip3
        '
        'BorrarBarButtonItem
        '
        Me.BorrarBarButtonItem.Caption = "Borrar"
        Me.BorrarBarButtonItem.Id = 11
        Me.BorrarBarButtonItem.LargeImageIndex = 3
        Me.BorrarBarButtonItem.Name = "BorrarBarButtonItem"
        ToolTipTitleItem6.Text = "Borrar"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Borrar la configuración de la contabilidad de entidad."
        ToolTipTitleItem7.LeftIndent = 6
        ToolTipTitleItem7.Text = "Northbrook Systems"
        SuperToolTip4.Items.Add(ToolTipTitleItem6)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        Me.BorrarBarButtonItem.SuperTip = SuperToolTip4
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.DocsBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.ImpsBarButtonItem)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Adicionales"
        '
        'DocsBarButtonItem
        '
        Me.DocsBarButtonItem.Caption = "Documentos"
        Me.DocsBarButtonItem.Id = 13
        Me.DocsBarButtonItem.LargeImageIndex = 5
        Me.DocsBarButtonItem.Name = "DocsBarButtonItem"
        '
        'ImpsBarButtonItem
        '
        Me.ImpsBarButtonItem.Caption = "Impuestos"
        Me.ImpsBarButtonItem.Id = 14
        Me.ImpsBarButtonItem.LargeImageIndex = 5
        Me.ImpsBarButtonItem.Name = "ImpsBarButtonItem"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Cancel.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Save.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Documents Add.png")
        Me.ImageCollection1.Images.SetKeyName(3, "Documents Delete.png")
        Me.ImageCollection1.Images.SetKeyName(4, "Documents Edit 2.png")
        Me.ImageCollection1.Images.SetKeyName(5, "Table Row Add Before.png")
        '
        'ComplementoGridControl
        '
        Me.ComplementoGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComplementoGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ComplementoGridControl.MainView = Me.ComplementoGridView
        Me.ComplementoGridControl.MenuManager = Me.RibbonControl
        Me.ComplementoGridControl.Name = "ComplementoGridControl"
        Me.ComplementoGridControl.Size = New System.Drawing.Size(780, 417)
        Me.ComplementoGridControl.TabIndex = 0
        Me.ComplementoGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ComplementoGridView})
        '
        'ComplementoGridView
        '
        Me.ComplementoGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.NUM_DOCGridColumn, Me.FechaPagoGridColumn, Me.FormaDePagoPGridColumn, Me.MonedaPGridColumn, Me.TipoCambioPGridColumn, Me.MontoGridColumn, Me.NumOperacionGridColumn, Me.RfcEmisorCtaOrdGridColumn, Me.NomBancoOrdExtGridColumn, Me.CtaOrdenanteGridColumn, Me.RfcEmisorCtaBenGridColumn, Me.CtaBeneficiarioGridColumn, Me.TipoCadPagoGridColumn, Me.CertPagoGridColumn, Me.CadPagoGridColumn, Me.SelloPagoGridColumn})
        Me.ComplementoGridView.GridControl = Me.ComplementoGridControl
        Me.ComplementoGridView.GroupPanelText = "Arrastra una columna aqui si deseas agrupar en base a esa columna"
        Me.ComplementoGridView.Name = "ComplementoGridView"
        Me.ComplementoGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ComplementoGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[True]
        Me.ComplementoGridView.OptionsBehavior.Editable = False
        Me.ComplementoGridView.OptionsBehavior.ReadOnly = True
        Me.ComplementoGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        '
        'NUM_DOCGridColumn
        '
        Me.NUM_DOCGridColumn.Caption = "NUM_DOC"
        Me.NUM_DOCGridColumn.FieldName = "NUM_DOC"
        Me.NUM_DOCGridColumn.Name = "NUM_DOCGridColumn"
        '
        'FechaPagoGridColumn
        '
        Me.FechaPagoGridColumn.Caption = "FechaPago"
        Me.FechaPagoGridColumn.FieldName = "FechaPago"
        Me.FechaPagoGridColumn.Name = "FechaPagoGridColumn"
        Me.FechaPagoGridColumn.Visible = True
        Me.FechaPagoGridColumn.VisibleIndex = 0
        Me.FechaPagoGridColumn.Width = 89
        '
        'FormaDePagoPGridColumn
        '
        Me.FormaDePagoPGridColumn.Caption = "FormaDePagoP"
        Me.FormaDePagoPGridColumn.FieldName = "FormaDePagoP"
        Me.FormaDePagoPGridColumn.Name = "FormaDePagoPGridColumn"
        Me.FormaDePagoPGridColumn.Visible = True
        Me.FormaDePagoPGridColumn.VisibleIndex = 1
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.AgregarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.EditarBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BorrarBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Adicionales"
        '
        'MonedaPGridColumn
        '
        Me.MonedaPGridColumn.Caption = "Moneda"
        Me.MonedaPGridColumn.FieldName = "MonedaP"
        Me.MonedaPGridColumn.Name = "MonedaPGridColumn"
        Me.MonedaPGridColumn.Visible = True
        Me.MonedaPGridColumn.VisibleIndex = 2
        '
        'TipoCambioPGridColumn
        '
        Me.TipoCambioPGridColumn.Caption = "TipoCambio"
        Me.TipoCambioPGridColumn.FieldName = "TipoCambioP"
        Me.TipoCambioPGridColumn.Name = "TipoCambioPGridColumn"
        Me.TipoCambioPGridColumn.Visible = True
        Me.TipoCambioPGridColumn.VisibleIndex = 3
        '
        'MontoGridColumn
        '
        Me.MontoGridColumn.Caption = "Monto"
        Me.MontoGridColumn.FieldName = "Monto"
        Me.MontoGridColumn.Name = "MontoGridColumn"
        Me.MontoGridColumn.Visible = True
        Me.MontoGridColumn.VisibleIndex = 4
        '
        'NumOperacionGridColumn
        '
        Me.NumOperacionGridColumn.Caption = "NumOperacion"
        Me.NumOperacionGridColumn.FieldName = "NumOperacion"
        Me.NumOperacionGridColumn.Name = "NumOperacionGridColumn"
        Me.NumOperacionGridColumn.Visible = True
        Me.NumOperacionGridColumn.VisibleIndex = 5
        '
        'RfcEmisorCtaOrdGridColumn
        '
        Me.RfcEmisorCtaOrdGridColumn.Caption = "RfcEmisorCtaOrd"
        Me.RfcEmisorCtaOrdGridColumn.FieldName = "RfcEmisorCtaOrd"
        Me.RfcEmisorCtaOrdGridColumn.Name = "RfcEmisorCtaOrdGridColumn"
        Me.RfcEmisorCtaOrdGridColumn.Visible = True
        Me.RfcEmisorCtaOrdGridColumn.VisibleIndex = 6
        '
        'NomBancoOrdExtGridColumn
        '
        Me.NomBancoOrdExtGridColumn.Caption = "NomBancoOrdExt"
        Me.NomBancoOrdExtGridColumn.FieldName = "NomBancoOrdExt"
        Me.NomBancoOrdExtGridColumn.Name = "NomBancoOrdExtGridColumn"
        Me.NomBancoOrdExtGridColumn.Visible = True
        Me.NomBancoOrdExtGridColumn.VisibleIndex = 7
        '
        'CtaOrdenanteGridColumn
        '
        Me.CtaOrdenanteGridColumn.Caption = "CtaOrdenante"
        Me.CtaOrdenanteGridColumn.FieldName = "CtaOrdenante"
        Me.CtaOrdenanteGridColumn.Name = "CtaOrdenanteGridColumn"
        Me.CtaOrdenanteGridColumn.Visible = True
        Me.CtaOrdenanteGridColumn.VisibleIndex = 8
        '
        'RfcEmisorCtaBenGridColumn
        '
        Me.RfcEmisorCtaBenGridColumn.Caption = "RfcEmisorCtaBen"
        Me.RfcEmisorCtaBenGridColumn.FieldName = "RfcEmisorCtaBen"
        Me.RfcEmisorCtaBenGridColumn.Name = "RfcEmisorCtaBenGridColumn"
        Me.RfcEmisorCtaBenGridColumn.Visible = True
        Me.RfcEmisorCtaBenGridColumn.VisibleIndex = 9
        '
        'CtaBeneficiarioGridColumn
        '
        Me.CtaBeneficiarioGridColumn.Caption = "CtaBeneficiario"
        Me.CtaBeneficiarioGridColumn.FieldName = "CtaBeneficiario"
        Me.CtaBeneficiarioGridColumn.Name = "CtaBeneficiarioGridColumn"
        Me.CtaBeneficiarioGridColumn.Visible = True
        Me.CtaBeneficiarioGridColumn.VisibleIndex = 10
        '
        'TipoCadPagoGridColumn
        '
        Me.TipoCadPagoGridColumn.Caption = "TipoCadPago"
        Me.TipoCadPagoGridColumn.FieldName = "TipoCadPago"
        Me.TipoCadPagoGridColumn.Name = "TipoCadPagoGridColumn"
        Me.TipoCadPagoGridColumn.Visible = True
        Me.TipoCadPagoGridColumn.VisibleIndex = 11
        '
        'CertPagoGridColumn
        '
        Me.CertPagoGridColumn.Caption = "CertPago"
        Me.CertPagoGridColumn.FieldName = "CertPago"
        Me.CertPagoGridColumn.Name = "CertPagoGridColumn"
        Me.CertPagoGridColumn.Visible = True
        Me.CertPagoGridColumn.VisibleIndex = 12
        '
        'CadPagoGridColumn
        '
        Me.CadPagoGridColumn.Caption = "CadPago"
        Me.CadPagoGridColumn.FieldName = "CadPago"
        Me.CadPagoGridColumn.Name = "CadPagoGridColumn"
        Me.CadPagoGridColumn.Visible = True
        Me.CadPagoGridColumn.VisibleIndex = 13
        '
        'SelloPagoGridColumn
        '
        Me.SelloPagoGridColumn.Caption = "SelloPago"
        Me.SelloPagoGridColumn.FieldName = "SelloPago"
        Me.SelloPagoGridColumn.Name = "SelloPagoGridColumn"
        Me.SelloPagoGridColumn.Visible = True
        Me.SelloPagoGridColumn.VisibleIndex = 14
        '
        'xFEC1020010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 579)
        Me.Name = "xFEC1020010"
        Me.Text = "Complemento Pagos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComplementoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AgregarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents ComplementoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ComplementoGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents EditarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BorrarBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents FechaPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NUM_DOCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents FormaDePagoPGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DocsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImpsBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents MonedaPGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoCambioPGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MontoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NumOperacionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RfcEmisorCtaOrdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NomBancoOrdExtGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CtaOrdenanteGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RfcEmisorCtaBenGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CtaBeneficiarioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TipoCadPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CertPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CadPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SelloPagoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
