<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XtraImportCFDGrid
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl1 reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ' NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    ' Se puede modificar usando el Diseñador de Windows Forms.  
    ' No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ValidatedFilesGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ValidateFilesGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFileName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FileNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CFDStructGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CFDStructRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.OriginalStringGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OriginalStringRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.CertificateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CertificateRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.FoliosGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FoliosRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.DigitalSealGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DigitalSealRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.BasicContentGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BasicContentRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnIsValid = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IsValidRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnResult = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ResultMessageRepositoryItemMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.InvoiceDateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorClaveGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EmisorRazonSocialGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ReceptorRazonSocialGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalAmountGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CurrencyGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImportedGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImportedRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.VersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AgrupacionIdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.VGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.CreationDaterow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.FileNamerow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.CFDStructrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.OriginalStringrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.Certificaterow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.Foliosrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.DigitalSealrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.BasicContentrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.IsValidrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.ResultMessagerow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.InvoiceDaterow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.EmisorRFCrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.EmisorRazonSocialrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.ReceptorRFCrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.ReceptorRazonSocialrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.Serierow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.Foliorow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.UUIDrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.TotalAmountrow = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.ComplementoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.ValidatedFilesGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValidateFilesGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IsValidRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ResultMessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportedRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ValidatedFilesGridControl
        '
        Me.ValidatedFilesGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValidatedFilesGridControl.Location = New System.Drawing.Point(0, 0)
        Me.ValidatedFilesGridControl.MainView = Me.ValidateFilesGridView
        Me.ValidatedFilesGridControl.Name = "ValidatedFilesGridControl"
        Me.ValidatedFilesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemHyperLinkEdit2, Me.CFDStructRepositoryItemCheckEdit, Me.OriginalStringRepositoryItemCheckEdit, Me.CertificateRepositoryItemCheckEdit, Me.FoliosRepositoryItemCheckEdit, Me.DigitalSealRepositoryItemCheckEdit, Me.BasicContentRepositoryItemCheckEdit, Me.IsValidRepositoryItemCheckEdit, Me.ImportedRepositoryItemCheckEdit, Me.ResultMessageRepositoryItemMemoEdit})
        Me.ValidatedFilesGridControl.Size = New System.Drawing.Size(631, 281)
        Me.ValidatedFilesGridControl.TabIndex = 8
        Me.ValidatedFilesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ValidateFilesGridView})
        '
        'ValidateFilesGridView
        '
        Me.ValidateFilesGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnFileName, Me.FileNameGridColumn, Me.CFDStructGridColumn, Me.OriginalStringGridColumn, Me.CertificateGridColumn, Me.FoliosGridColumn, Me.DigitalSealGridColumn, Me.BasicContentGridColumn, Me.ComplementoGridColumn, Me.GridColumnIsValid, Me.GridColumnResult, Me.InvoiceDateGridColumn, Me.EmisorClaveGridColumn, Me.EmisorRFCGridColumn, Me.EmisorRazonSocialGridColumn, Me.ReceptorRFCGridColumn, Me.ReceptorRazonSocialGridColumn, Me.SerieGridColumn, Me.FolioGridColumn, Me.UUIDGridColumn, Me.TotalAmountGridColumn, Me.CurrencyGridColumn, Me.ImportedGridColumn, Me.VersionGridColumn, Me.AgrupacionIdGridColumn})
        Me.ValidateFilesGridView.GridControl = Me.ValidatedFilesGridControl
        Me.ValidateFilesGridView.Name = "ValidateFilesGridView"
        Me.ValidateFilesGridView.OptionsView.ColumnAutoWidth = False
        Me.ValidateFilesGridView.OptionsView.RowAutoHeight = True
        Me.ValidateFilesGridView.OptionsView.ShowFooter = True
        Me.ValidateFilesGridView.OptionsView.ShowGroupPanel = False
        Me.ValidateFilesGridView.OptionsView.ShowPreview = True
        Me.ValidateFilesGridView.PreviewFieldName = "ResultMessage"
        '
        'GridColumnId
        '
        Me.GridColumnId.Caption = "ID"
        Me.GridColumnId.FieldName = "NUM_DOC"
        Me.GridColumnId.Name = "GridColumnId"
        Me.GridColumnId.OptionsColumn.AllowEdit = False
        Me.GridColumnId.OptionsColumn.AllowFocus = False
        Me.GridColumnId.OptionsColumn.ReadOnly = True
        '
        'GridColumnFileName
        '
        Me.GridColumnFileName.Caption = "Archivo CFD"
        Me.GridColumnFileName.FieldName = "CfdFileName"
        Me.GridColumnFileName.Name = "GridColumnFileName"
        Me.GridColumnFileName.OptionsColumn.AllowEdit = False
        Me.GridColumnFileName.OptionsColumn.AllowFocus = False
        Me.GridColumnFileName.OptionsColumn.ReadOnly = True
        Me.GridColumnFileName.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "CfdFileName", "{0} Archivos")})
        Me.GridColumnFileName.Width = 323
        '
        'FileNameGridColumn
        '
        Me.FileNameGridColumn.Caption = "Archivo"
        Me.FileNameGridColumn.FieldName = "FileName"
        Me.FileNameGridColumn.Name = "FileNameGridColumn"
        Me.FileNameGridColumn.OptionsColumn.AllowEdit = False
        Me.FileNameGridColumn.OptionsColumn.AllowFocus = False
        Me.FileNameGridColumn.OptionsColumn.ReadOnly = True
        Me.FileNameGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "FileName", "{0} Archivos")})
        Me.FileNameGridColumn.Visible = True
        Me.FileNameGridColumn.VisibleIndex = 0
        Me.FileNameGridColumn.Width = 100
        '
        'CFDStructGridColumn
        '
        Me.CFDStructGridColumn.Caption = "Estructura"
        Me.CFDStructGridColumn.ColumnEdit = Me.CFDStructRepositoryItemCheckEdit
        Me.CFDStructGridColumn.FieldName = "CFDStruct"
        Me.CFDStructGridColumn.Name = "CFDStructGridColumn"
        Me.CFDStructGridColumn.OptionsColumn.AllowEdit = False
        Me.CFDStructGridColumn.OptionsColumn.AllowFocus = False
        Me.CFDStructGridColumn.OptionsColumn.ReadOnly = True
        Me.CFDStructGridColumn.Visible = True
        Me.CFDStructGridColumn.VisibleIndex = 2
        Me.CFDStructGridColumn.Width = 58
        '
        'CFDStructRepositoryItemCheckEdit
        '
        Me.CFDStructRepositoryItemCheckEdit.AutoHeight = False
        Me.CFDStructRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.CFDStructRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.CFDStructRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.CFDStructRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.CFDStructRepositoryItemCheckEdit.Name = "CFDStructRepositoryItemCheckEdit"
        '
        'OriginalStringGridColumn
        '
        Me.OriginalStringGridColumn.Caption = "Cadena Original"
        Me.OriginalStringGridColumn.ColumnEdit = Me.OriginalStringRepositoryItemCheckEdit
        Me.OriginalStringGridColumn.FieldName = "OriginalString"
        Me.OriginalStringGridColumn.Name = "OriginalStringGridColumn"
        Me.OriginalStringGridColumn.OptionsColumn.AllowEdit = False
        Me.OriginalStringGridColumn.OptionsColumn.AllowFocus = False
        Me.OriginalStringGridColumn.OptionsColumn.ReadOnly = True
        Me.OriginalStringGridColumn.Visible = True
        Me.OriginalStringGridColumn.VisibleIndex = 3
        Me.OriginalStringGridColumn.Width = 58
        '
        'OriginalStringRepositoryItemCheckEdit
        '
        Me.OriginalStringRepositoryItemCheckEdit.AutoHeight = False
        Me.OriginalStringRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.OriginalStringRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.OriginalStringRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.OriginalStringRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.OriginalStringRepositoryItemCheckEdit.Name = "OriginalStringRepositoryItemCheckEdit"
        '
        'CertificateGridColumn
        '
        Me.CertificateGridColumn.Caption = "Certificado"
        Me.CertificateGridColumn.ColumnEdit = Me.CertificateRepositoryItemCheckEdit
        Me.CertificateGridColumn.FieldName = "Certificate"
        Me.CertificateGridColumn.Name = "CertificateGridColumn"
        Me.CertificateGridColumn.OptionsColumn.AllowEdit = False
        Me.CertificateGridColumn.OptionsColumn.AllowFocus = False
        Me.CertificateGridColumn.OptionsColumn.ReadOnly = True
        Me.CertificateGridColumn.Visible = True
        Me.CertificateGridColumn.VisibleIndex = 4
        Me.CertificateGridColumn.Width = 58
        '
        'CertificateRepositoryItemCheckEdit
        '
        Me.CertificateRepositoryItemCheckEdit.AutoHeight = False
        Me.CertificateRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.CertificateRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.CertificateRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.CertificateRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.CertificateRepositoryItemCheckEdit.Name = "CertificateRepositoryItemCheckEdit"
        '
        'FoliosGridColumn
        '
        Me.FoliosGridColumn.Caption = "Folios"
        Me.FoliosGridColumn.ColumnEdit = Me.FoliosRepositoryItemCheckEdit
        Me.FoliosGridColumn.FieldName = "Folios"
        Me.FoliosGridColumn.Name = "FoliosGridColumn"
        Me.FoliosGridColumn.OptionsColumn.AllowEdit = False
        Me.FoliosGridColumn.OptionsColumn.AllowFocus = False
        Me.FoliosGridColumn.OptionsColumn.ReadOnly = True
        Me.FoliosGridColumn.Visible = True
        Me.FoliosGridColumn.VisibleIndex = 5
        Me.FoliosGridColumn.Width = 58
        '
        'FoliosRepositoryItemCheckEdit
        '
        Me.FoliosRepositoryItemCheckEdit.AutoHeight = False
        Me.FoliosRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.FoliosRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.FoliosRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.FoliosRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.FoliosRepositoryItemCheckEdit.Name = "FoliosRepositoryItemCheckEdit"
        '
        'DigitalSealGridColumn
        '
        Me.DigitalSealGridColumn.Caption = "Sello Digital"
        Me.DigitalSealGridColumn.ColumnEdit = Me.DigitalSealRepositoryItemCheckEdit
        Me.DigitalSealGridColumn.FieldName = "DigitalSeal"
        Me.DigitalSealGridColumn.Name = "DigitalSealGridColumn"
        Me.DigitalSealGridColumn.OptionsColumn.AllowEdit = False
        Me.DigitalSealGridColumn.OptionsColumn.AllowFocus = False
        Me.DigitalSealGridColumn.OptionsColumn.ReadOnly = True
        Me.DigitalSealGridColumn.Visible = True
        Me.DigitalSealGridColumn.VisibleIndex = 6
        Me.DigitalSealGridColumn.Width = 58
        '
        'DigitalSealRepositoryItemCheckEdit
        '
        Me.DigitalSealRepositoryItemCheckEdit.AutoHeight = False
        Me.DigitalSealRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.DigitalSealRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.DigitalSealRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.DigitalSealRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.DigitalSealRepositoryItemCheckEdit.Name = "DigitalSealRepositoryItemCheckEdit"
        '
        'BasicContentGridColumn
        '
        Me.BasicContentGridColumn.Caption = "Contenido Básico"
        Me.BasicContentGridColumn.ColumnEdit = Me.BasicContentRepositoryItemCheckEdit
        Me.BasicContentGridColumn.FieldName = "BasicContent"
        Me.BasicContentGridColumn.Name = "BasicContentGridColumn"
        Me.BasicContentGridColumn.OptionsColumn.AllowEdit = False
        Me.BasicContentGridColumn.OptionsColumn.AllowFocus = False
        Me.BasicContentGridColumn.OptionsColumn.ReadOnly = True
        Me.BasicContentGridColumn.Visible = True
        Me.BasicContentGridColumn.VisibleIndex = 7
        Me.BasicContentGridColumn.Width = 58
        '
        'BasicContentRepositoryItemCheckEdit
        '
        Me.BasicContentRepositoryItemCheckEdit.AutoHeight = False
        Me.BasicContentRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.BasicContentRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.BasicContentRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.BasicContentRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.BasicContentRepositoryItemCheckEdit.Name = "BasicContentRepositoryItemCheckEdit"
        '
        'GridColumnIsValid
        '
        Me.GridColumnIsValid.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GridColumnIsValid.AppearanceCell.Options.UseBackColor = True
        Me.GridColumnIsValid.Caption = "Valida"
        Me.GridColumnIsValid.ColumnEdit = Me.IsValidRepositoryItemCheckEdit
        Me.GridColumnIsValid.FieldName = "IsValid"
        Me.GridColumnIsValid.MaxWidth = 60
        Me.GridColumnIsValid.MinWidth = 60
        Me.GridColumnIsValid.Name = "GridColumnIsValid"
        Me.GridColumnIsValid.OptionsColumn.AllowEdit = False
        Me.GridColumnIsValid.OptionsColumn.AllowFocus = False
        Me.GridColumnIsValid.OptionsColumn.ReadOnly = True
        Me.GridColumnIsValid.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "IsValid", "{0} Validas")})
        Me.GridColumnIsValid.UnboundType = DevExpress.Data.UnboundColumnType.Boolean
        Me.GridColumnIsValid.Visible = True
        Me.GridColumnIsValid.VisibleIndex = 8
        Me.GridColumnIsValid.Width = 60
        '
        'IsValidRepositoryItemCheckEdit
        '
        Me.IsValidRepositoryItemCheckEdit.AutoHeight = False
        Me.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.IsValidRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.IsValidRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.IsValidRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit"
        '
        'GridColumnResult
        '
        Me.GridColumnResult.Caption = "Mensaje"
        Me.GridColumnResult.ColumnEdit = Me.ResultMessageRepositoryItemMemoEdit
        Me.GridColumnResult.FieldName = "ResultMessage"
        Me.GridColumnResult.Name = "GridColumnResult"
        Me.GridColumnResult.OptionsColumn.AllowEdit = False
        Me.GridColumnResult.OptionsColumn.AllowFocus = False
        Me.GridColumnResult.OptionsColumn.ReadOnly = True
        Me.GridColumnResult.Visible = True
        Me.GridColumnResult.VisibleIndex = 9
        Me.GridColumnResult.Width = 185
        '
        'ResultMessageRepositoryItemMemoEdit
        '
        Me.ResultMessageRepositoryItemMemoEdit.Name = "ResultMessageRepositoryItemMemoEdit"
        '
        'InvoiceDateGridColumn
        '
        Me.InvoiceDateGridColumn.Caption = "Fecha"
        Me.InvoiceDateGridColumn.FieldName = "InvoiceDate"
        Me.InvoiceDateGridColumn.Name = "InvoiceDateGridColumn"
        Me.InvoiceDateGridColumn.OptionsColumn.AllowEdit = False
        Me.InvoiceDateGridColumn.OptionsColumn.AllowFocus = False
        Me.InvoiceDateGridColumn.OptionsColumn.ReadOnly = True
        Me.InvoiceDateGridColumn.Visible = True
        Me.InvoiceDateGridColumn.VisibleIndex = 11
        '
        'EmisorClaveGridColumn
        '
        Me.EmisorClaveGridColumn.Caption = "Clave Proveedor"
        Me.EmisorClaveGridColumn.FieldName = "EmisorClave"
        Me.EmisorClaveGridColumn.Name = "EmisorClaveGridColumn"
        Me.EmisorClaveGridColumn.OptionsColumn.AllowEdit = False
        Me.EmisorClaveGridColumn.OptionsColumn.AllowFocus = False
        Me.EmisorClaveGridColumn.OptionsColumn.ReadOnly = True
        Me.EmisorClaveGridColumn.Visible = True
        Me.EmisorClaveGridColumn.VisibleIndex = 12
        '
        'EmisorRFCGridColumn
        '
        Me.EmisorRFCGridColumn.Caption = "Emisor RFC"
        Me.EmisorRFCGridColumn.FieldName = "EmisorRFC"
        Me.EmisorRFCGridColumn.Name = "EmisorRFCGridColumn"
        Me.EmisorRFCGridColumn.OptionsColumn.AllowEdit = False
        Me.EmisorRFCGridColumn.OptionsColumn.AllowFocus = False
        Me.EmisorRFCGridColumn.OptionsColumn.ReadOnly = True
        Me.EmisorRFCGridColumn.Visible = True
        Me.EmisorRFCGridColumn.VisibleIndex = 13
        '
        'EmisorRazonSocialGridColumn
        '
        Me.EmisorRazonSocialGridColumn.Caption = "Emisor Razon Social"
        Me.EmisorRazonSocialGridColumn.FieldName = "EmisorRazonSocial"
        Me.EmisorRazonSocialGridColumn.Name = "EmisorRazonSocialGridColumn"
        Me.EmisorRazonSocialGridColumn.OptionsColumn.AllowEdit = False
        Me.EmisorRazonSocialGridColumn.OptionsColumn.AllowFocus = False
        Me.EmisorRazonSocialGridColumn.OptionsColumn.ReadOnly = True
        Me.EmisorRazonSocialGridColumn.Visible = True
        Me.EmisorRazonSocialGridColumn.VisibleIndex = 14
        '
        'ReceptorRFCGridColumn
        '
        Me.ReceptorRFCGridColumn.Caption = "Receptor RFC"
        Me.ReceptorRFCGridColumn.FieldName = "ReceptorRFC"
        Me.ReceptorRFCGridColumn.Name = "ReceptorRFCGridColumn"
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorRFCGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorRFCGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorRFCGridColumn.Visible = True
        Me.ReceptorRFCGridColumn.VisibleIndex = 15
        '
        'ReceptorRazonSocialGridColumn
        '
        Me.ReceptorRazonSocialGridColumn.Caption = "Receptor Razon Social"
        Me.ReceptorRazonSocialGridColumn.FieldName = "ReceptorRazonSocial"
        Me.ReceptorRazonSocialGridColumn.Name = "ReceptorRazonSocialGridColumn"
        Me.ReceptorRazonSocialGridColumn.OptionsColumn.AllowEdit = False
        Me.ReceptorRazonSocialGridColumn.OptionsColumn.AllowFocus = False
        Me.ReceptorRazonSocialGridColumn.OptionsColumn.ReadOnly = True
        Me.ReceptorRazonSocialGridColumn.Visible = True
        Me.ReceptorRazonSocialGridColumn.VisibleIndex = 16
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.OptionsColumn.AllowEdit = False
        Me.SerieGridColumn.OptionsColumn.AllowFocus = False
        Me.SerieGridColumn.OptionsColumn.ReadOnly = True
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 17
        '
        'FolioGridColumn
        '
        Me.FolioGridColumn.Caption = "Folio"
        Me.FolioGridColumn.FieldName = "Folio"
        Me.FolioGridColumn.Name = "FolioGridColumn"
        Me.FolioGridColumn.OptionsColumn.AllowEdit = False
        Me.FolioGridColumn.OptionsColumn.AllowFocus = False
        Me.FolioGridColumn.OptionsColumn.ReadOnly = True
        Me.FolioGridColumn.Visible = True
        Me.FolioGridColumn.VisibleIndex = 18
        '
        'UUIDGridColumn
        '
        Me.UUIDGridColumn.Caption = "UUID"
        Me.UUIDGridColumn.FieldName = "UUID"
        Me.UUIDGridColumn.Name = "UUIDGridColumn"
        Me.UUIDGridColumn.OptionsColumn.AllowEdit = False
        Me.UUIDGridColumn.OptionsColumn.AllowFocus = False
        Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.UUIDGridColumn.Visible = True
        Me.UUIDGridColumn.VisibleIndex = 19
        '
        'TotalAmountGridColumn
        '
        Me.TotalAmountGridColumn.Caption = "Total"
        Me.TotalAmountGridColumn.DisplayFormat.FormatString = "{0:c2}"
        Me.TotalAmountGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TotalAmountGridColumn.FieldName = "TotalAmount"
        Me.TotalAmountGridColumn.Name = "TotalAmountGridColumn"
        Me.TotalAmountGridColumn.OptionsColumn.AllowEdit = False
        Me.TotalAmountGridColumn.OptionsColumn.AllowFocus = False
        Me.TotalAmountGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalAmountGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalAmount", "{0:c2}")})
        Me.TotalAmountGridColumn.Visible = True
        Me.TotalAmountGridColumn.VisibleIndex = 20
        '
        'CurrencyGridColumn
        '
        Me.CurrencyGridColumn.Caption = "Moneda"
        Me.CurrencyGridColumn.FieldName = "Currency"
        Me.CurrencyGridColumn.Name = "CurrencyGridColumn"
        Me.CurrencyGridColumn.OptionsColumn.AllowEdit = False
        Me.CurrencyGridColumn.OptionsColumn.AllowFocus = False
        Me.CurrencyGridColumn.OptionsColumn.ReadOnly = True
        Me.CurrencyGridColumn.Visible = True
        Me.CurrencyGridColumn.VisibleIndex = 21
        '
        'ImportedGridColumn
        '
        Me.ImportedGridColumn.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportedGridColumn.AppearanceCell.Options.UseBackColor = True
        Me.ImportedGridColumn.Caption = "Importada"
        Me.ImportedGridColumn.ColumnEdit = Me.ImportedRepositoryItemCheckEdit
        Me.ImportedGridColumn.FieldName = "Imported"
        Me.ImportedGridColumn.Name = "ImportedGridColumn"
        Me.ImportedGridColumn.OptionsColumn.AllowEdit = False
        Me.ImportedGridColumn.OptionsColumn.AllowFocus = False
        Me.ImportedGridColumn.OptionsColumn.ReadOnly = True
        Me.ImportedGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Imported", "{0} importadas")})
        Me.ImportedGridColumn.Visible = True
        Me.ImportedGridColumn.VisibleIndex = 10
        '
        'ImportedRepositoryItemCheckEdit
        '
        Me.ImportedRepositoryItemCheckEdit.AutoHeight = False
        Me.ImportedRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.ImportedRepositoryItemCheckEdit.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.ImportedRepositoryItemCheckEdit.ImageOptions.ImageGrayed = My.Resources.Resources.Disable
        Me.ImportedRepositoryItemCheckEdit.ImageOptions.ImageUnchecked = My.Resources.Resources.Error1
        Me.ImportedRepositoryItemCheckEdit.Name = "ImportedRepositoryItemCheckEdit"
        '
        'VersionGridColumn
        '
        Me.VersionGridColumn.Caption = "Versión"
        Me.VersionGridColumn.FieldName = "Version"
        Me.VersionGridColumn.Name = "VersionGridColumn"
        Me.VersionGridColumn.Visible = True
        Me.VersionGridColumn.VisibleIndex = 1
        '
        'AgrupacionIdGridColumn
        '
        Me.AgrupacionIdGridColumn.Caption = "AgrupacionId"
        Me.AgrupacionIdGridColumn.FieldName = "AgrupacionId"
        Me.AgrupacionIdGridColumn.Name = "AgrupacionIdGridColumn"
        '
        'RepositoryItemHyperLinkEdit2
        '
        Me.RepositoryItemHyperLinkEdit2.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit2.Name = "RepositoryItemHyperLinkEdit2"
        Me.RepositoryItemHyperLinkEdit2.SingleClick = True
        '
        'VGridControl1
        '
        Me.VGridControl1.Location = New System.Drawing.Point(3, 58)
        Me.VGridControl1.Name = "VGridControl1"
        Me.VGridControl1.RecordWidth = 499
        Me.VGridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6, Me.RepositoryItemCheckEdit7, Me.RepositoryItemMemoEdit1})
        Me.VGridControl1.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.CreationDaterow, Me.FileNamerow, Me.CFDStructrow, Me.OriginalStringrow, Me.Certificaterow, Me.Foliosrow, Me.DigitalSealrow, Me.BasicContentrow, Me.IsValidrow, Me.ResultMessagerow, Me.InvoiceDaterow, Me.EmisorRFCrow, Me.EmisorRazonSocialrow, Me.ReceptorRFCrow, Me.ReceptorRazonSocialrow, Me.Serierow, Me.Foliorow, Me.UUIDrow, Me.TotalAmountrow})
        Me.VGridControl1.Size = New System.Drawing.Size(628, 220)
        Me.VGridControl1.TabIndex = 9
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.ReadOnly = True
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit4.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit4.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
        Me.RepositoryItemCheckEdit4.ReadOnly = True
        '
        'RepositoryItemCheckEdit5
        '
        Me.RepositoryItemCheckEdit5.AutoHeight = False
        Me.RepositoryItemCheckEdit5.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit5.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit5.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit5.Name = "RepositoryItemCheckEdit5"
        Me.RepositoryItemCheckEdit5.ReadOnly = True
        '
        'RepositoryItemCheckEdit6
        '
        Me.RepositoryItemCheckEdit6.AutoHeight = False
        Me.RepositoryItemCheckEdit6.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit6.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit6.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit6.Name = "RepositoryItemCheckEdit6"
        '
        'RepositoryItemCheckEdit7
        '
        Me.RepositoryItemCheckEdit7.AutoHeight = False
        Me.RepositoryItemCheckEdit7.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit7.ImageOptions.ImageChecked = My.Resources.Resources.Check
        Me.RepositoryItemCheckEdit7.ImageOptions.ImageUnchecked = My.Resources.Resources.Deleted
        Me.RepositoryItemCheckEdit7.Name = "RepositoryItemCheckEdit7"
        Me.RepositoryItemCheckEdit7.ReadOnly = True
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'CreationDaterow
        '
        Me.CreationDaterow.Name = "CreationDaterow"
        Me.CreationDaterow.Properties.Caption = "Fecha"
        Me.CreationDaterow.Properties.FieldName = "CreationDate"
        Me.CreationDaterow.Properties.ReadOnly = True
        '
        'FileNamerow
        '
        Me.FileNamerow.Name = "FileNamerow"
        Me.FileNamerow.Properties.Caption = "Archivo"
        Me.FileNamerow.Properties.FieldName = "FileName"
        Me.FileNamerow.Properties.ReadOnly = True
        '
        'CFDStructrow
        '
        Me.CFDStructrow.Name = "CFDStructrow"
        Me.CFDStructrow.Properties.Caption = "Estructura"
        Me.CFDStructrow.Properties.FieldName = "CFDStruct"
        Me.CFDStructrow.Properties.ReadOnly = True
        Me.CFDStructrow.Properties.RowEdit = Me.RepositoryItemCheckEdit1
        '
        'OriginalStringrow
        '
        Me.OriginalStringrow.Name = "OriginalStringrow"
        Me.OriginalStringrow.Properties.Caption = "Cadena Original"
        Me.OriginalStringrow.Properties.FieldName = "OriginalString"
        Me.OriginalStringrow.Properties.ReadOnly = True
        Me.OriginalStringrow.Properties.RowEdit = Me.RepositoryItemCheckEdit2
        '
        'Certificaterow
        '
        Me.Certificaterow.Name = "Certificaterow"
        Me.Certificaterow.Properties.Caption = "Certificado"
        Me.Certificaterow.Properties.FieldName = "Certificate"
        Me.Certificaterow.Properties.ReadOnly = True
        Me.Certificaterow.Properties.RowEdit = Me.RepositoryItemCheckEdit3
        '
        'Foliosrow
        '
        Me.Foliosrow.Name = "Foliosrow"
        Me.Foliosrow.Properties.Caption = "Folios"
        Me.Foliosrow.Properties.FieldName = "Folios"
        Me.Foliosrow.Properties.ReadOnly = True
        Me.Foliosrow.Properties.RowEdit = Me.RepositoryItemCheckEdit4
        '
        'DigitalSealrow
        '
        Me.DigitalSealrow.Name = "DigitalSealrow"
        Me.DigitalSealrow.Properties.Caption = "Sello Digital"
        Me.DigitalSealrow.Properties.FieldName = "DigitalSeal"
        Me.DigitalSealrow.Properties.ReadOnly = True
        Me.DigitalSealrow.Properties.RowEdit = Me.RepositoryItemCheckEdit5
        '
        'BasicContentrow
        '
        Me.BasicContentrow.Name = "BasicContentrow"
        Me.BasicContentrow.Properties.Caption = "Contenido Básico"
        Me.BasicContentrow.Properties.FieldName = "BasicContent"
        Me.BasicContentrow.Properties.ReadOnly = True
        Me.BasicContentrow.Properties.RowEdit = Me.RepositoryItemCheckEdit6
        '
        'IsValidrow
        '
        Me.IsValidrow.Name = "IsValidrow"
        Me.IsValidrow.Properties.Caption = "Válida"
        Me.IsValidrow.Properties.FieldName = "IsValid"
        Me.IsValidrow.Properties.ReadOnly = True
        Me.IsValidrow.Properties.RowEdit = Me.RepositoryItemCheckEdit7
        '
        'ResultMessagerow
        '
        Me.ResultMessagerow.Height = 80
        Me.ResultMessagerow.Name = "ResultMessagerow"
        Me.ResultMessagerow.Properties.Caption = "Mensaje"
        Me.ResultMessagerow.Properties.FieldName = "ResultMessage"
        Me.ResultMessagerow.Properties.ReadOnly = True
        Me.ResultMessagerow.Properties.RowEdit = Me.RepositoryItemMemoEdit1
        '
        'InvoiceDaterow
        '
        Me.InvoiceDaterow.Name = "InvoiceDaterow"
        Me.InvoiceDaterow.Properties.Caption = "Fecha Factura"
        Me.InvoiceDaterow.Properties.FieldName = "InvoiceDate"
        Me.InvoiceDaterow.Properties.ReadOnly = True
        '
        'EmisorRFCrow
        '
        Me.EmisorRFCrow.Name = "EmisorRFCrow"
        Me.EmisorRFCrow.Properties.Caption = "Emisor RFC"
        Me.EmisorRFCrow.Properties.FieldName = "EmisorRFC"
        Me.EmisorRFCrow.Properties.ReadOnly = True
        '
        'EmisorRazonSocialrow
        '
        Me.EmisorRazonSocialrow.Name = "EmisorRazonSocialrow"
        Me.EmisorRazonSocialrow.Properties.Caption = "Emisor Razón Social"
        Me.EmisorRazonSocialrow.Properties.FieldName = "EmisorRazonSocial"
        Me.EmisorRazonSocialrow.Properties.ReadOnly = True
        '
        'ReceptorRFCrow
        '
        Me.ReceptorRFCrow.Name = "ReceptorRFCrow"
        Me.ReceptorRFCrow.Properties.Caption = "Receptor RFC"
        Me.ReceptorRFCrow.Properties.FieldName = "ReceptorRFC"
        Me.ReceptorRFCrow.Properties.ReadOnly = True
        '
        'ReceptorRazonSocialrow
        '
        Me.ReceptorRazonSocialrow.Name = "ReceptorRazonSocialrow"
        Me.ReceptorRazonSocialrow.Properties.Caption = "Receptor Razon Social"
        Me.ReceptorRazonSocialrow.Properties.FieldName = "ReceptorRazonSocial"
        Me.ReceptorRazonSocialrow.Properties.ReadOnly = True
        '
        'Serierow
        '
        Me.Serierow.Name = "Serierow"
        Me.Serierow.Properties.Caption = "Serie"
        Me.Serierow.Properties.FieldName = "Serie"
        Me.Serierow.Properties.ReadOnly = True
        '
        'Foliorow
        '
        Me.Foliorow.Name = "Foliorow"
        Me.Foliorow.Properties.Caption = "Folio"
        Me.Foliorow.Properties.FieldName = "Folio"
        Me.Foliorow.Properties.ReadOnly = True
        '
        'UUIDrow
        '
        Me.UUIDrow.Name = "UUIDrow"
        Me.UUIDrow.Properties.Caption = "UUID"
        Me.UUIDrow.Properties.FieldName = "UUID"
        Me.UUIDrow.Properties.ReadOnly = True
        '
        'TotalAmountrow
        '
        Me.TotalAmountrow.Name = "TotalAmountrow"
        Me.TotalAmountrow.Properties.Caption = "Total"
        Me.TotalAmountrow.Properties.FieldName = "TotalAmount"
        Me.TotalAmountrow.Properties.Format.FormatString = "c2"
        Me.TotalAmountrow.Properties.Format.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.TotalAmountrow.Properties.ReadOnly = True
        '
        'ComplementoGridColumn
        '
        Me.ComplementoGridColumn.Caption = "Complemento CP"
        Me.ComplementoGridColumn.FieldName = "Complemento"
        Me.ComplementoGridColumn.Name = "ComplementoGridColumn"
        Me.ComplementoGridColumn.Visible = True
        Me.ComplementoGridColumn.VisibleIndex = 22
        '
        'XtraImportCFDGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ValidatedFilesGridControl)
        Me.Controls.Add(Me.VGridControl1)
        Me.Name = "XtraImportCFDGrid"
        Me.Size = New System.Drawing.Size(631, 281)
        CType(Me.ValidatedFilesGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValidateFilesGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CFDStructRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OriginalStringRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CertificateRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FoliosRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DigitalSealRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BasicContentRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IsValidRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ResultMessageRepositoryItemMemoEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportedRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ValidatedFilesGridControl As DevExpress.XtraGrid.GridControl
    Public WithEvents ValidateFilesGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFileName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FileNameGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CFDStructGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CFDStructRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents OriginalStringGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents OriginalStringRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents CertificateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CertificateRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents FoliosGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FoliosRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents DigitalSealGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DigitalSealRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents BasicContentGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents BasicContentRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumnIsValid As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IsValidRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents GridColumnResult As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ResultMessageRepositoryItemMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents InvoiceDateGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmisorClaveGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmisorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EmisorRazonSocialGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRFCGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ReceptorRazonSocialGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SerieGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FolioGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents UUIDGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalAmountGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CurrencyGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImportedGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImportedRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemHyperLinkEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemCheckEdit7 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents CreationDaterow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents FileNamerow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents CFDStructrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents OriginalStringrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents Certificaterow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents Foliosrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents DigitalSealrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents BasicContentrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents IsValidrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents ResultMessagerow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents InvoiceDaterow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents EmisorRFCrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents EmisorRazonSocialrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents ReceptorRFCrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents ReceptorRazonSocialrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents Serierow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents Foliorow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents UUIDrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents TotalAmountrow As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents VersionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AgrupacionIdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ComplementoGridColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
