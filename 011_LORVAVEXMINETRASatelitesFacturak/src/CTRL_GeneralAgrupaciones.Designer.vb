<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_GeneralAgrupaciones
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim XyDiagram1 As DevExpress.XtraCharts.XYDiagram = New DevExpress.XtraCharts.XYDiagram()
        Dim PointSeriesLabel1 As DevExpress.XtraCharts.PointSeriesLabel = New DevExpress.XtraCharts.PointSeriesLabel()
        Dim PointOptions1 As DevExpress.XtraCharts.PointOptions = New DevExpress.XtraCharts.PointOptions()
        Dim PointOptions2 As DevExpress.XtraCharts.PointOptions = New DevExpress.XtraCharts.PointOptions()
        Dim LineSeriesView1 As DevExpress.XtraCharts.LineSeriesView = New DevExpress.XtraCharts.LineSeriesView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ceChartDataVertical = New DevExpress.XtraEditors.CheckEdit()
        Me.comboChartType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.labelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.ceSelectionOnly = New DevExpress.XtraEditors.CheckEdit()
        Me.checkShowPointLabels = New DevExpress.XtraEditors.CheckEdit()
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.PivotGridControl1 = New DevExpress.XtraPivotGrid.PivotGridControl()
        Me.MesPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.OrigenPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.TipoComprobantePivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.TotalPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.MonedaPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.AgrupacionPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.IvaPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.SubtotalPivotGridField = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.PivotGridField1 = New DevExpress.XtraPivotGrid.PivotGridField()
        Me.chartControl1 = New DevExpress.XtraCharts.ChartControl()
        Me.Panel1.SuspendLayout()
        CType(Me.ceChartDataVertical.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.comboChartType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ceSelectionOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.checkShowPointLabels.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.PivotGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chartControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(XyDiagram1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(PointSeriesLabel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(LineSeriesView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ceChartDataVertical)
        Me.Panel1.Controls.Add(Me.comboChartType)
        Me.Panel1.Controls.Add(Me.labelControl2)
        Me.Panel1.Controls.Add(Me.ceSelectionOnly)
        Me.Panel1.Controls.Add(Me.checkShowPointLabels)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(774, 33)
        Me.Panel1.TabIndex = 22
        Me.Panel1.Visible = False
        '
        'ceChartDataVertical
        '
        Me.ceChartDataVertical.Location = New System.Drawing.Point(580, 8)
        Me.ceChartDataVertical.Name = "ceChartDataVertical"
        Me.ceChartDataVertical.Properties.AutoWidth = True
        Me.ceChartDataVertical.Properties.Caption = "Ordenar por columna"
        Me.ceChartDataVertical.Size = New System.Drawing.Size(124, 19)
        Me.ceChartDataVertical.TabIndex = 20
        Me.ceChartDataVertical.ToolTip = "Toggles whether series in a chart control are created based on PivotGrid columns " &
    "or rows"
        '
        'comboChartType
        '
        Me.comboChartType.EditValue = "Line"
        Me.comboChartType.Location = New System.Drawing.Point(96, 7)
        Me.comboChartType.Name = "comboChartType"
        Me.comboChartType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.comboChartType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.comboChartType.Size = New System.Drawing.Size(154, 20)
        Me.comboChartType.TabIndex = 15
        '
        'labelControl2
        '
        Me.labelControl2.Location = New System.Drawing.Point(14, 10)
        Me.labelControl2.Name = "labelControl2"
        Me.labelControl2.Size = New System.Drawing.Size(76, 13)
        Me.labelControl2.TabIndex = 14
        Me.labelControl2.Text = "Tipo de Grafica:"
        '
        'ceSelectionOnly
        '
        Me.ceSelectionOnly.EditValue = True
        Me.ceSelectionOnly.Location = New System.Drawing.Point(338, 8)
        Me.ceSelectionOnly.Name = "ceSelectionOnly"
        Me.ceSelectionOnly.Properties.AutoWidth = True
        Me.ceSelectionOnly.Properties.Caption = "Multiseleccion"
        Me.ceSelectionOnly.Size = New System.Drawing.Size(88, 19)
        Me.ceSelectionOnly.TabIndex = 18
        Me.ceSelectionOnly.ToolTip = "Toggles whether all PivotGrid cells or selected cells only should be represented " &
    "in the Chart"
        '
        'checkShowPointLabels
        '
        Me.checkShowPointLabels.EditValue = True
        Me.checkShowPointLabels.Location = New System.Drawing.Point(447, 8)
        Me.checkShowPointLabels.Name = "checkShowPointLabels"
        Me.checkShowPointLabels.Properties.AutoWidth = True
        Me.checkShowPointLabels.Properties.Caption = "Mostrar etiquetas"
        Me.checkShowPointLabels.Size = New System.Drawing.Size(108, 19)
        Me.checkShowPointLabels.TabIndex = 16
        Me.checkShowPointLabels.ToolTip = "Toggles whether value labels are shown in the Chart control"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainerControl1.Collapsed = True
        Me.SplitContainerControl1.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel2
        Me.SplitContainerControl1.Horizontal = False
        Me.SplitContainerControl1.Location = New System.Drawing.Point(2, 36)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.PivotGridControl1)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.chartControl1)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(780, 319)
        Me.SplitContainerControl1.SplitterPosition = 239
        Me.SplitContainerControl1.TabIndex = 23
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'PivotGridControl1
        '
        Me.PivotGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PivotGridControl1.Fields.AddRange(New DevExpress.XtraPivotGrid.PivotGridField() {Me.MesPivotGridField, Me.OrigenPivotGridField, Me.TipoComprobantePivotGridField, Me.TotalPivotGridField, Me.MonedaPivotGridField, Me.AgrupacionPivotGridField, Me.IvaPivotGridField, Me.SubtotalPivotGridField, Me.PivotGridField1})
        Me.PivotGridControl1.Location = New System.Drawing.Point(0, 0)
        Me.PivotGridControl1.Name = "PivotGridControl1"
        Me.PivotGridControl1.OptionsPrint.PrintColumnHeaders = DevExpress.Utils.DefaultBoolean.[True]
        Me.PivotGridControl1.OptionsPrint.PrintDataHeaders = DevExpress.Utils.DefaultBoolean.[True]
        Me.PivotGridControl1.OptionsPrint.PrintFilterHeaders = DevExpress.Utils.DefaultBoolean.[True]
        Me.PivotGridControl1.OptionsPrint.PrintHorzLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.PivotGridControl1.OptionsPrint.PrintRowHeaders = DevExpress.Utils.DefaultBoolean.[True]
        Me.PivotGridControl1.Size = New System.Drawing.Size(780, 314)
        Me.PivotGridControl1.TabIndex = 0
        '
        'MesPivotGridField
        '
        Me.MesPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea
        Me.MesPivotGridField.AreaIndex = 0
        Me.MesPivotGridField.Caption = "Mes"
        Me.MesPivotGridField.FieldName = "Mes"
        Me.MesPivotGridField.Name = "MesPivotGridField"
        '
        'OrigenPivotGridField
        '
        Me.OrigenPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea
        Me.OrigenPivotGridField.AreaIndex = 0
        Me.OrigenPivotGridField.Caption = "Origen"
        Me.OrigenPivotGridField.FieldName = "Origen"
        Me.OrigenPivotGridField.Name = "OrigenPivotGridField"
        '
        'TipoComprobantePivotGridField
        '
        Me.TipoComprobantePivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea
        Me.TipoComprobantePivotGridField.AreaIndex = 1
        Me.TipoComprobantePivotGridField.Caption = "Tipo Comprobante"
        Me.TipoComprobantePivotGridField.FieldName = "TipoComprobante"
        Me.TipoComprobantePivotGridField.Name = "TipoComprobantePivotGridField"
        '
        'TotalPivotGridField
        '
        Me.TotalPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea
        Me.TotalPivotGridField.AreaIndex = 1
        Me.TotalPivotGridField.Caption = "Total"
        Me.TotalPivotGridField.CellFormat.FormatString = "{0:c2}"
        Me.TotalPivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.TotalPivotGridField.FieldName = "Total"
        Me.TotalPivotGridField.Name = "TotalPivotGridField"
        '
        'MonedaPivotGridField
        '
        Me.MonedaPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea
        Me.MonedaPivotGridField.AreaIndex = 0
        Me.MonedaPivotGridField.Caption = "Comprobantes"
        Me.MonedaPivotGridField.FieldName = "Comprobantes"
        Me.MonedaPivotGridField.Name = "MonedaPivotGridField"
        '
        'AgrupacionPivotGridField
        '
        Me.AgrupacionPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea
        Me.AgrupacionPivotGridField.AreaIndex = 2
        Me.AgrupacionPivotGridField.Caption = "Agrupacion"
        Me.AgrupacionPivotGridField.FieldName = "Agrupacion"
        Me.AgrupacionPivotGridField.Name = "AgrupacionPivotGridField"
        '
        'IvaPivotGridField
        '
        Me.IvaPivotGridField.AreaIndex = 0
        Me.IvaPivotGridField.Caption = "IVA"
        Me.IvaPivotGridField.CellFormat.FormatString = "{0:c2}"
        Me.IvaPivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.IvaPivotGridField.FieldName = "Iva"
        Me.IvaPivotGridField.Name = "IvaPivotGridField"
        '
        'SubtotalPivotGridField
        '
        Me.SubtotalPivotGridField.AreaIndex = 1
        Me.SubtotalPivotGridField.Caption = "Sub Total"
        Me.SubtotalPivotGridField.CellFormat.FormatString = "{0:c2}"
        Me.SubtotalPivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.SubtotalPivotGridField.FieldName = "Subtotal"
        Me.SubtotalPivotGridField.Name = "SubtotalPivotGridField"
        '
        'PivotGridField1
        '
        Me.PivotGridField1.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea
        Me.PivotGridField1.AreaIndex = 3
        Me.PivotGridField1.Caption = "AgrupacionId"
        Me.PivotGridField1.FieldName = "AgrupacionId"
        Me.PivotGridField1.Name = "PivotGridField1"
        Me.PivotGridField1.Visible = False
        '
        'chartControl1
        '
        Me.chartControl1.DataSource = Me.PivotGridControl1
        XyDiagram1.AxisX.Label.Staggered = True
        XyDiagram1.AxisX.Range.ScrollingRange.SideMarginsEnabled = True
        XyDiagram1.AxisX.Range.SideMarginsEnabled = True
        XyDiagram1.AxisX.Title.Text = "Origen Tipo Comprobante Agrupacion"
        XyDiagram1.AxisX.VisibleInPanesSerializable = "-1"
        XyDiagram1.AxisY.NumericOptions.Format = DevExpress.XtraCharts.NumericFormat.Currency
        XyDiagram1.AxisY.Range.ScrollingRange.SideMarginsEnabled = True
        XyDiagram1.AxisY.Range.SideMarginsEnabled = True
        XyDiagram1.AxisY.Title.Text = "Comprobantes Total"
        XyDiagram1.AxisY.VisibleInPanesSerializable = "-1"
        Me.chartControl1.Diagram = XyDiagram1
        Me.chartControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartControl1.Legend.MaxHorizontalPercentage = 30.0R
        Me.chartControl1.Location = New System.Drawing.Point(0, 0)
        Me.chartControl1.Name = "chartControl1"
        Me.chartControl1.SeriesSerializable = New DevExpress.XtraCharts.Series(-1) {}
        Me.chartControl1.SeriesTemplate.ArgumentScaleType = DevExpress.XtraCharts.ScaleType.Qualitative
        Me.chartControl1.SeriesTemplate.CrosshairLabelPattern = "{S}: {V: C2}"
        PointSeriesLabel1.LineVisible = True
        PointOptions1.ValueNumericOptions.Format = DevExpress.XtraCharts.NumericFormat.Currency
        PointSeriesLabel1.PointOptions = PointOptions1
        Me.chartControl1.SeriesTemplate.Label = PointSeriesLabel1
        Me.chartControl1.SeriesTemplate.LabelsVisibility = DevExpress.Utils.DefaultBoolean.[False]
        PointOptions2.ValueNumericOptions.Format = DevExpress.XtraCharts.NumericFormat.Currency
        Me.chartControl1.SeriesTemplate.LegendPointOptions = PointOptions2
        Me.chartControl1.SeriesTemplate.SynchronizePointOptions = False
        Me.chartControl1.SeriesTemplate.ValueDataMembersSerializable = "Values"
        Me.chartControl1.SeriesTemplate.View = LineSeriesView1
        Me.chartControl1.Size = New System.Drawing.Size(0, 0)
        Me.chartControl1.TabIndex = 4
        '
        'CTRL_GeneralAgrupaciones
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CTRL_GeneralAgrupaciones"
        Me.Size = New System.Drawing.Size(785, 358)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.ceChartDataVertical.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.comboChartType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ceSelectionOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.checkShowPointLabels.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.PivotGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(XyDiagram1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(PointSeriesLabel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(LineSeriesView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chartControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Private WithEvents ceChartDataVertical As DevExpress.XtraEditors.CheckEdit
    Private WithEvents comboChartType As DevExpress.XtraEditors.ComboBoxEdit
    Private WithEvents labelControl2 As DevExpress.XtraEditors.LabelControl
    Private WithEvents ceSelectionOnly As DevExpress.XtraEditors.CheckEdit
    Private WithEvents checkShowPointLabels As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Private WithEvents PivotGridControl1 As DevExpress.XtraPivotGrid.PivotGridControl
    Friend WithEvents MesPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents OrigenPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TipoComprobantePivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents TotalPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents MonedaPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents AgrupacionPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents IvaPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Friend WithEvents SubtotalPivotGridField As DevExpress.XtraPivotGrid.PivotGridField
    Private WithEvents chartControl1 As DevExpress.XtraCharts.ChartControl
    Friend WithEvents PivotGridField1 As DevExpress.XtraPivotGrid.PivotGridField
End Class
