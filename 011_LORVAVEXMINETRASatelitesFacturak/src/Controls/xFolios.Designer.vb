Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFolios
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.FoliosGridControl = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnApprovalNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnApprovalYear = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFirstFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnLastFolio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumnId = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSerie = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnTipo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnBook = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolioActual = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnActivo = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.FoliosGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FoliosGridControl
        '
        Me.FoliosGridControl.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.GridView2
        GridLevelNode1.RelationName = "Folios"
        Me.FoliosGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.FoliosGridControl.Location = New System.Drawing.Point(0, 0)
        Me.FoliosGridControl.MainView = Me.GridView1
        Me.FoliosGridControl.Name = "FoliosGridControl"
        Me.FoliosGridControl.Size = New System.Drawing.Size(692, 287)
        Me.FoliosGridControl.TabIndex = 1
        Me.FoliosGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2, Me.GridView1})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnApprovalNumber, Me.GridColumnApprovalYear, Me.GridColumnFirstFolio, Me.GridColumnLastFolio})
        Me.GridView2.GridControl = Me.FoliosGridControl
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.Editable = False
        '
        'GridColumnApprovalNumber
        '
        Me.GridColumnApprovalNumber.Caption = "No. de Aprobación"
        Me.GridColumnApprovalNumber.FieldName = "ApprovalNumber"
        Me.GridColumnApprovalNumber.Name = "GridColumnApprovalNumber"
        Me.GridColumnApprovalNumber.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalNumber.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalNumber.Visible = True
        Me.GridColumnApprovalNumber.VisibleIndex = 0
        '
        'GridColumnApprovalYear
        '
        Me.GridColumnApprovalYear.Caption = "Año de Aprobación"
        Me.GridColumnApprovalYear.FieldName = "ApprovalYear"
        Me.GridColumnApprovalYear.Name = "GridColumnApprovalYear"
        Me.GridColumnApprovalYear.OptionsColumn.AllowEdit = False
        Me.GridColumnApprovalYear.OptionsColumn.ReadOnly = True
        Me.GridColumnApprovalYear.Visible = True
        Me.GridColumnApprovalYear.VisibleIndex = 1
        '
        'GridColumnFirstFolio
        '
        Me.GridColumnFirstFolio.Caption = "Folio Inicial"
        Me.GridColumnFirstFolio.FieldName = "FirstFolio"
        Me.GridColumnFirstFolio.Name = "GridColumnFirstFolio"
        Me.GridColumnFirstFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnFirstFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnFirstFolio.Visible = True
        Me.GridColumnFirstFolio.VisibleIndex = 2
        '
        'GridColumnLastFolio
        '
        Me.GridColumnLastFolio.Caption = "Folio Final"
        Me.GridColumnLastFolio.FieldName = "LastFolio"
        Me.GridColumnLastFolio.Name = "GridColumnLastFolio"
        Me.GridColumnLastFolio.OptionsColumn.AllowEdit = False
        Me.GridColumnLastFolio.OptionsColumn.ReadOnly = True
        Me.GridColumnLastFolio.Visible = True
        Me.GridColumnLastFolio.VisibleIndex = 3
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumnId, Me.GridColumnSerie, Me.GridColumnTipo, Me.GridColumnBook, Me.GridColumnFolioActual, Me.GridColumnActivo})
        Me.GridView1.GridControl = Me.FoliosGridControl
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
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
        'GridColumnSerie
        '
        Me.GridColumnSerie.Caption = "Serie"
        Me.GridColumnSerie.FieldName = "Series"
        Me.GridColumnSerie.Name = "GridColumnSerie"
        Me.GridColumnSerie.OptionsColumn.AllowEdit = False
        Me.GridColumnSerie.OptionsColumn.ReadOnly = True
        Me.GridColumnSerie.Visible = True
        Me.GridColumnSerie.VisibleIndex = 1
        '
        'GridColumnTipo
        '
        Me.GridColumnTipo.Caption = "Tipo"
        Me.GridColumnTipo.FieldName = "OperationType"
        Me.GridColumnTipo.Name = "GridColumnTipo"
        Me.GridColumnTipo.OptionsColumn.AllowEdit = False
        Me.GridColumnTipo.OptionsColumn.ReadOnly = True
        Me.GridColumnTipo.Visible = True
        Me.GridColumnTipo.VisibleIndex = 2
        '
        'GridColumnBook
        '
        Me.GridColumnBook.Caption = "Id Book"
        Me.GridColumnBook.FieldName = "BookId"
        Me.GridColumnBook.Name = "GridColumnBook"
        Me.GridColumnBook.OptionsColumn.AllowEdit = False
        Me.GridColumnBook.OptionsColumn.ReadOnly = True
        Me.GridColumnBook.Visible = True
        Me.GridColumnBook.VisibleIndex = 3
        '
        'GridColumnFolioActual
        '
        Me.GridColumnFolioActual.Caption = "Folio Actual"
        Me.GridColumnFolioActual.FieldName = "NextFolio"
        Me.GridColumnFolioActual.Name = "GridColumnFolioActual"
        Me.GridColumnFolioActual.OptionsColumn.AllowEdit = False
        Me.GridColumnFolioActual.OptionsColumn.ReadOnly = True
        Me.GridColumnFolioActual.Visible = True
        Me.GridColumnFolioActual.VisibleIndex = 4
        '
        'GridColumnActivo
        '
        Me.GridColumnActivo.Caption = "Activo"
        Me.GridColumnActivo.FieldName = "Active"
        Me.GridColumnActivo.Name = "GridColumnActivo"
        Me.GridColumnActivo.OptionsColumn.AllowEdit = False
        Me.GridColumnActivo.OptionsColumn.ReadOnly = True
        Me.GridColumnActivo.Visible = True
        Me.GridColumnActivo.VisibleIndex = 5
        '
        'xFolios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FoliosGridControl)
        Me.Name = "xFolios"
        Me.Size = New System.Drawing.Size(692, 287)
        CType(Me.FoliosGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FoliosGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnApprovalNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnApprovalYear As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFirstFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnLastFolio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumnId As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnSerie As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnTipo As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnBook As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnFolioActual As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumnActivo As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
