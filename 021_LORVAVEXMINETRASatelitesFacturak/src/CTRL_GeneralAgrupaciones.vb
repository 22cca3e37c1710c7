''' <summary>
''' A user control that shows grouped rows in a DevExpress pivot grid with a linked chart, lets the
''' user pick the chart type and label, series and selection options, and reports which AgrupacionId
''' values lie behind the focused cell. A caller passes a DataTable to LoadPivotGridData, which
''' binds and refreshes the grid and chart and then clears the host ribbon form's status message.
''' Moving the focused cell drills into its source rows, stores their distinct AgrupacionId values
''' in AgrupacionIdList and raises FocuserRowChanged so listeners can read that list. Setting
''' IsResumenAnual to False switches the control to a fixed, read-only layout. Draw and display-text
''' handlers format the Total, Sub Total, IVA and Registros cells.
''' </summary>
Public Class CTRL_GeneralAgrupaciones

    Private m_gMaestraList As List(Of Entity.CLS_gMaestraInfo)
    Public m_anio As Integer = 0
    Public m_Mes As String = ""
    Private LastUUID As String = ""

    Public gMaestraBal As Business.CLS_gMaestraBAL
    Public AgrupacionesBAL As Business.CLS_AgrupacionesBAL
    Private m_IsResumenanual As Boolean
    ''' <summary>
    ''' Only assigning False has a side effect: it calls HideResumenAnual, and assigning True later
    ''' does not restore that layout.
    ''' </summary>
    Public Property IsResumenAnual As Boolean
        Get
            Return m_IsResumenanual
        End Get
        Set(value As Boolean)
            m_IsResumenanual = value
            If Not value Then
                HideResumenAnual()
            End If
        End Set
    End Property

    Private m_AgrupacionIdList As List(Of Integer)
    ''' <summary>
    ''' The focused-cell handler fills this with distinct non-null AgrupacionId values, assigning a
    ''' new list each time the drill-down has rows, so a listener holding the earlier list keeps the
    ''' old values.
    ''' </summary>
    Public Property AgrupacionIdList As List(Of Integer)
        Get
            Return m_AgrupacionIdList
        End Get
        Set(value As List(Of Integer))
            m_AgrupacionIdList = value
        End Set
    End Property
    Private _IsCancelledVisible As Boolean

    Public Property IsCancelledVisible As Boolean
        Get
            Return _IsCancelledVisible
        End Get
        Set(value As Boolean)
            _IsCancelledVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Devuelve el PivotGraid del control
    ''' </summary>
    Public ReadOnly Property pivot As DevExpress.XtraPivotGrid.PivotGridControl
        Get
            Return PivotGridControl1
        End Get
    End Property

#Region "constructores"
    ''' <summary>
    ''' InitializeComponent must run before LoadComboInformation, because that method fills the
    ''' designer-created chart-type combo.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        LoadComboInformation()

        gMaestraBal = New Business.CLS_gMaestraBAL
        AgrupacionesBAL = New Business.CLS_AgrupacionesBAL
    End Sub

#End Region


#Region "PivotChart"
    ' Fills the chart-type combo with the chart's view types; the designer's "Line" is the one selected.
    Private Sub LoadComboInformation()
        For Each type As DevExpress.XtraCharts.ViewType In [Enum].GetValues(GetType(DevExpress.XtraCharts.ViewType))
            comboChartType.Properties.Items.Add(type)
        Next
        comboChartType.SelectedItem = DevExpress.XtraCharts.ViewType.Line
    End Sub

    ''' <summary>
    ''' Rebuilds the series template for the chosen view type, then keeps labels and crosshair
    ''' opposite to each other: labels on turns the crosshair off, and the reverse. Views without a
    ''' label disable the checkbox. Views not based on a simple diagram force the legend visible,
    ''' and nothing here hides it again. 3D diagrams get mouse rotation, zoom and scrolling.
    ''' </summary>
    Private Sub comboBoxEdit2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles comboChartType.SelectedIndexChanged

        Try
            chartControl1.SeriesTemplate.ChangeView(CType(comboChartType.SelectedItem, DevExpress.XtraCharts.ViewType))
            If chartControl1.SeriesTemplate.Label IsNot Nothing Then
                chartControl1.SeriesTemplate.LabelsVisibility = (If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[True], DevExpress.Utils.DefaultBoolean.[False]))
                chartControl1.CrosshairEnabled = (If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[False], DevExpress.Utils.DefaultBoolean.[True]))
                checkShowPointLabels.Enabled = True
            Else
                checkShowPointLabels.Enabled = False
            End If
            If Not (TypeOf chartControl1.SeriesTemplate.View Is DevExpress.XtraCharts.SimpleDiagramSeriesViewBase) Then
                chartControl1.Legend.Visible = True
            End If
            If TypeOf chartControl1.Diagram Is DevExpress.XtraCharts.Diagram3D Then
                Dim diagram As DevExpress.XtraCharts.Diagram3D = DirectCast(chartControl1.Diagram, DevExpress.XtraCharts.Diagram3D)
                diagram.RuntimeRotation = True
                diagram.RuntimeZooming = True
                diagram.RuntimeScrolling = True
            End If

            ' Area-type and 3D bar views get transparency 135 out of 255, about 53 percent. Any
            ' other view that supports transparency is reset to 0, fully opaque.
            For Each series As DevExpress.XtraCharts.Series In chartControl1.Series
                Dim transparentView As DevExpress.XtraCharts.ISupportTransparency = TryCast(series.View, DevExpress.XtraCharts.ISupportTransparency)
                If transparentView IsNot Nothing Then
                    If TypeOf series.View Is DevExpress.XtraCharts.AreaSeriesView OrElse TypeOf series.View Is DevExpress.XtraCharts.Area3DSeriesView OrElse TypeOf series.View Is DevExpress.XtraCharts.RadarAreaSeriesView OrElse TypeOf series.View Is DevExpress.XtraCharts.Bar3DSeriesView Then
                        transparentView.Transparency = CByte(135)
                    Else
                        transparentView.Transparency = CByte(0)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same label and crosshair pairing as the view-type handler, so the two are never
    ''' enabled together.
    ''' </summary>
    Private Sub checkEdit1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkShowPointLabels.CheckedChanged

        Try
            chartControl1.SeriesTemplate.LabelsVisibility = (If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[True], DevExpress.Utils.DefaultBoolean.[False]))
            chartControl1.CrosshairEnabled = (If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[False], DevExpress.Utils.DefaultBoolean.[True]))
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub ceChartDataVertical_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ceChartDataVertical.CheckedChanged
        ' Toggle whether series in a chart control are created based on PivotGrid columns or rows
        PivotGridControl1.OptionsChartDataSource.ProvideDataByColumns = ceChartDataVertical.Checked
    End Sub
    Private Sub ceSelectionOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ceSelectionOnly.CheckedChanged
        'Toggle whether all PivotGrid cells or selected cells only should be represented in the Chart
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = ceSelectionOnly.Checked
    End Sub
    ''' <summary>
    ''' Paints negative Total, Sub Total and IVA values red. The "Total" match is case-sensitive,
    ''' while the other two captions are compared ignoring case.
    ''' </summary>
    Private Sub PivotGridControl1_CustomDrawCell(sender As Object, e As DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs) Handles PivotGridControl1.CustomDrawCell
        Try

            If e IsNot Nothing Then
                If e.DataField.Caption = "Total" OrElse String.Compare(e.DataField.Caption, "Sub Total", True) = 0 OrElse String.Compare(e.DataField.Caption, "IVA", True) = 0 Then

                    If e.Value < 0 Then e.Appearance.ForeColor = Color.Red
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    ''' <summary>
    ''' Currency cells are shown with two decimals and a leading zero, negatives take a minus sign
    ''' rather than parentheses, and grouping follows the current culture. For example, -1234.5
    ''' under en-US shows as -$1,234.50. Registros uses the "D" integer format, so 42 shows as "42".
    ''' </summary>
    Private Sub PivotGridControl1_CustomCellDisplayText(sender As Object, e As DevExpress.XtraPivotGrid.PivotCellDisplayTextEventArgs) Handles PivotGridControl1.CustomCellDisplayText
        Try
            If e.DataField.Caption = "Total" OrElse String.Compare(e.DataField.Caption, "Sub Total", True) = 0 OrElse String.Compare(e.DataField.Caption, "IVA", True) = 0 Then

                System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone.CurrencyNegativePattern = 14

                e.DisplayText = FormatCurrency(e.Value, 2, TriState.True, TriState.False, TriState.UseDefault)
            End If
            If e.DataField.Caption = "Registros" Then
                e.DisplayText = String.Format("{0:D}", e.Value)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Public Event FocuserRowChanged(sender As Object, e As System.EventArgs)
    ''' <summary>
    ''' The drill-down returns the source rows behind the focused cell. They are copied to a
    ''' DataTable, reduced to distinct AgrupacionId values and filtered for nulls. When the
    ''' drill-down is empty, the list and the event are left untouched. A source without an
    ''' AgrupacionId column makes ToTable throw, and the catch shows that error in a message box.
    ''' </summary>
    Private Sub PivotGridControl1_FocusedCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PivotGridControl1.FocusedCellChanged
        Try
            ' Получить элемент таблицы
            Dim args As DevExpress.XtraPivotGrid.PivotCellEventArgs = PivotGridControl1.Cells.GetFocusedCellInfo()
            Dim ds As DataTable = ConvertPivotDrillDownDataSourceToDataTable(args.CreateDrillDownDataSource())
            If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then


                Dim view As New DataView(ds)
                ' The True argument keeps only distinct rows. For example, ids 5, 5, 7 and null
                ' become 5, 7 and null, and the loop below then drops the null.
                ds = view.ToTable(True, "AgrupacionId")
                m_AgrupacionIdList = New List(Of Integer)

                For Each dr As DataRow In ds.Rows
                    If Not IsDBNull(dr(0)) Then
                        m_AgrupacionIdList.Add(CInt(dr(0)))
                    End If

                Next
                ' Forwards the incoming sender and args, so the sender is the grid or, when called
                ' through FocusedCellChanged, this control.
                RaiseEvent FocuserRowChanged(sender, e)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

#End Region

#Region "Data Methods"

    ''' <summary>
    ''' Any failure is rethrown as a new exception whose text carries the original message and
    ''' LastUUID. The Finally block clears the status message whether or not binding succeeds.
    ''' </summary>
    Public Overridable Sub LoadPivotGridData(DataSource As DataTable)
        Try

            PivotGridControl1.DataSource = DataSource
            PivotGridControl1.RefreshData()
            chartControl1.RefreshData()


        Catch ex As Exception
            Throw New Exception(String.Format("LoadPivotGridData: {0}{1}Ultimo UUID{2}", ex.Message, vbNewLine, LastUUID))
        Finally
            SetProgramMessageToFront("")
        End Try
    End Sub

    ''' <summary>
    ''' Each call flips the chart panel: a collapsed panel is expanded and Panel1 shown, otherwise
    ''' the panel is collapsed and Panel1 hidden.
    ''' </summary>
    Public Sub ShowGraph()
        If SplitContainerControl1.IsPanelCollapsed Then
            SplitContainerControl1.Collapsed = False
            Panel1.Visible = True
        Else
            SplitContainerControl1.Collapsed = True
            Panel1.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Columns come from the ITypedList property descriptors, and each row's values are read in
    ''' that same column order, so the positional array passed to Rows.Add lines up. A source that
    ''' is not an ITypedList yields an empty table with no columns, and a RowCount of 0 yields
    ''' columns but no rows.
    ''' </summary>
    Protected Function ConvertPivotDrillDownDataSourceToDataTable(ByVal source As DevExpress.XtraPivotGrid.PivotDrillDownDataSource) As DataTable

        ' Create a empty datatable
        Dim result As New DataTable()
        Dim typedList As System.ComponentModel.ITypedList = TryCast(source, System.ComponentModel.ITypedList)
        If typedList Is Nothing Then
            Return result
        End If

        ' Create the columns for the empty datatable
        For Each pd As System.ComponentModel.PropertyDescriptor In typedList.GetItemProperties(Nothing)
            result.Columns.Add(pd.Name, pd.PropertyType)
        Next

        ' Add data to the datatable
        For rowCount As Integer = 0 To source.RowCount - 1
            Dim values As New List(Of Object)()
            For Each column As DataColumn In result.Columns
                values.Add(source.GetValue(rowCount, column.ColumnName))
            Next
            result.Rows.Add(values.ToArray())
        Next

        Return result
    End Function


    ''' <summary>
    ''' Hides the month, IVA and subtotal fields, turns off every customization option listed below,
    ''' allows only single selection and expands all groups.
    ''' </summary>
    Private Sub HideResumenAnual()

        MesPivotGridField.Visible = False
        IvaPivotGridField.Visible = False
        SubtotalPivotGridField.Visible = False

        PivotGridControl1.OptionsCustomization.AllowCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowEdit = False
        PivotGridControl1.OptionsCustomization.AllowDrag = False
        PivotGridControl1.OptionsCustomization.AllowDragInCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowFilter = False

        PivotGridControl1.OptionsSelection.MultiSelect = False
        PivotGridControl1.ExpandAll()


        ' Panel2 is disposed, not hidden, so later calls cannot show it again, and the container
        ' is docked to fill the space it leaves.
        SplitContainerControl1.Panel2.Dispose()
        SplitContainerControl1.Dock = DockStyle.Fill

        PivotGridControl1.OptionsChartDataSource.SelectionOnly = False
        ' A maximum selection height of 1 limits any selection to a single row.
        PivotGridControl1.OptionsSelection.MaxHeight = 1

    End Sub

    ''' <summary>
    ''' Lets callers re-run the focused-cell logic, so AgrupacionIdList and FocuserRowChanged
    ''' reflect the current focus without the user moving it.
    ''' </summary>
    Public Sub FocusedCellChanged()
        PivotGridControl1_FocusedCellChanged(Me, New System.EventArgs)
    End Sub
#End Region


    ''' <summary>
    ''' Acts only when the parent form is an eBookGeneralRibbonForm. DoEvents lets the message
    ''' repaint at once, and any exception is swallowed so that setting the status text never
    ''' interrupts the caller.
    ''' </summary>
    Private Sub SetProgramMessageToFront(ByVal Message As String)
        Try
            Dim parentForm As MINETRA.WinForms.eBookGeneralRibbonForm = TryCast(Me.ParentForm, MINETRA.WinForms.eBookGeneralRibbonForm)
            If parentForm IsNot Nothing Then
                parentForm.SetProgramMessage(Message)
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
