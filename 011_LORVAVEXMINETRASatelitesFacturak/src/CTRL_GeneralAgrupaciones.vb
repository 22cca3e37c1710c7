' A user control that shows a DataTable in a DevExpress pivot grid alongside a chart, with option
' checkboxes that pick how the grid feeds the chart. The cell events format the Total, Sub Total
' and IVA fields as currency and paint their negative values red. When the focused cell changes,
' its drill-down rows are reduced to distinct AgrupacionId values, stored in AgrupacionIdList, and
' FocuserRowChanged is raised so the host can read that list. Setting IsResumenAnual to False
' locks the grid down and removes the chart panel for good.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraCharts
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Public Class CTRL_GeneralAgrupaciones

    ' CONSTRUCTOR
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        LoadComboInformation()

        gMaestraBal = New CLS_gMaestraBAL
        AgrupacionesBAL = New CLS_AgrupacionesBAL

        ' This is wired with AddHandler after LoadComboInformation has run, so no selection
        ' changes made during that setup reach the chart-type handler.
        AddHandler comboChartType.SelectedIndexChanged, AddressOf comboBoxEdit2_SelectedIndexChanged
    End Sub

    ' MANEJADOR DE EVENTOS
    Public Event FocuserRowChanged(ByVal sender As Object, e As EventArgs)

    ' ATRIBUTOS
    Private m_gMaestraList As List(Of CLS_gMaestraInfo)

    Public m_anio As Integer = 0
    Public m_Mes As String = ""
    ''' <summary>
    ''' Read only by LoadPivotGridData, which adds it to the text of the exception it throws.
    ''' </summary>
    Dim LastUUID As String = ""

    Public gMaestraBal As CLS_gMaestraBAL
    Public AgrupacionesBAL As CLS_AgrupacionesBAL

    ''' <summary>
    ''' Only the False case acts. Setting True later does not bring back what HideResumenAnual
    ''' removed, because the chart panel has been disposed.
    ''' </summary>
    Public Property IsResumenAnual As Boolean
        Get
            Return m_IsResumenanual
        End Get
        Set(ByVal value As Boolean)
            m_IsResumenanual = value
            If Not value Then
                HideResumenAnual()
            End If
        End Set
    End Property

    Private m_IsResumenanual As Boolean
    Private m_AgrupacionIdList As List(Of Integer)
    ''' <summary>
    ''' The focused-cell handler replaces this with a new list each time, so callers holding the old
    ''' reference do not see later changes.
    ''' </summary>
    Public Property AgrupacionIdList As List(Of Integer)
        Get
            Return m_AgrupacionIdList
        End Get
        Set(ByVal value As List(Of Integer))
            m_AgrupacionIdList = value
        End Set
    End Property

    Public Property IsCancelledVisible As Boolean

    Public ReadOnly Property pivot As DevExpress.XtraPivotGrid.PivotGridControl
        Get
            Return PivotGridControl1
        End Get
    End Property


    ''' <summary>
    ''' Point labels and the crosshair are kept mutually exclusive: turning labels on disables the
    ''' crosshair, and turning them off enables it again.
    ''' </summary>
    Private Sub checkEdit1_CheckedChanged(ByVal sender As Object, e As EventArgs) Handles checkShowPointLabels.CheckedChanged
        Try
            chartControl1.SeriesTemplate.LabelsVisibility = If(checkShowPointLabels.Checked, DefaultBoolean.[True], DefaultBoolean.[False])
            chartControl1.CrosshairEnabled = If(checkShowPointLabels.Checked, DefaultBoolean.[False], DefaultBoolean.[True])
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ceChartDataVertical_CheckedChanged(ByVal sender As Object, e As EventArgs) Handles ceChartDataVertical.CheckedChanged
        PivotGridControl1.OptionsChartDataSource.ProvideDataByColumns = ceChartDataVertical.Checked
    End Sub

    Private Sub ceSelectionOnly_CheckedChanged(ByVal sender As Object, e As EventArgs) Handles ceSelectionOnly.CheckedChanged
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = ceSelectionOnly.Checked
    End Sub

    ''' <summary>
    ''' Only the three money fields turn red below zero. "Total" is matched case-sensitively, while
    ''' "Sub Total" and "IVA" are matched ignoring case.
    ''' </summary>
    Private Sub PivotGridControl1_CustomDrawCell(ByVal sender As Object, ByVal e As PivotCustomDrawCellEventArgs) Handles PivotGridControl1.CustomDrawCell
        Try
            ' Procedimiento opcional 
            If e IsNot Nothing Then
                If (e.DataField.Caption = "Total" OrElse (String.Compare(e.DataField.Caption, "Sub Total", True) = 0)) OrElse (String.Compare(e.DataField.Caption, "IVA", True) = 0) Then
                    If e.Value < 0 Then
                        e.Appearance.ForeColor = Color.Red
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub PivotGridControl1_CustomCellDisplayText(ByVal sender As Object, ByVal e As PivotCellDisplayTextEventArgs) Handles PivotGridControl1.CustomCellDisplayText
        Try
            If (e.DataField.Caption = "Total" OrElse (String.Compare(e.DataField.Caption, "Sub Total", True) = 0)) OrElse (String.Compare(e.DataField.Caption, "IVA", True) = 0) Then
                Dim c = CultureInfo.CreateSpecificCulture("en-US")
                Dim nfi = CType(c.NumberFormat.Clone(), NumberFormatInfo)
                nfi.CurrencyNegativePattern = 14
                ' Negatives get a leading minus instead of parentheses, and values under 1 keep
                ' the leading zero, so -0.5 shows as "-$0.50" under en-US.
                e.DisplayText = FormatCurrency(e.Value, 2, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.UseDefault)
            End If

            ' The "D" format accepts only integral values. A count of 42 displays as "42".
            If e.DataField.Caption = "Registros" Then
                e.DisplayText = String.Format("{0:D}", e.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Drill-down rows of the focused cell become the AgrupacionId list. For example, rows holding
    ''' 3, 3, 7 and DBNull give {3, 7}. If the drill-down is empty, the previous list stays and no
    ''' event is raised.
    ''' </summary>
    Private Sub PivotGridControl1_FocusedCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PivotGridControl1.FocusedCellChanged
        Try

            Dim cells As PivotGridCells = Me.PivotGridControl1.Cells
            Dim focusedCell As PivotCellEventArgs = cells.GetFocusedCellInfo()
            Dim oDataTable As DataTable
            oDataTable = ConvertPivotDrillDownDataSourceToDataTable(focusedCell.CreateDrillDownDataSource)

            If oDataTable IsNot Nothing AndAlso oDataTable.Rows.Count > 0 Then
                Dim oDataView As DataView = New DataView(oDataTable)
                ' ToTable with True keeps distinct values only. It throws if the grid's source has
                ' no AgrupacionId column, and that error ends up in the message box below.
                oDataTable = oDataView.ToTable(True, "AgrupacionId")
                m_AgrupacionIdList = New List(Of Integer)
                For Each orr As DataRow In oDataTable.Rows
                    If Not IsDBNull(orr(0)) Then
                        m_AgrupacionIdList.Add(CType(orr(0), Integer))
                    End If
                Next

                RaiseEvent FocuserRowChanged(sender, e)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Grid and chart are refreshed after the new source is set. Any failure is rethrown wrapped,
    ''' and the Finally block always clears the host's status message.
    ''' </summary>
    Public Overridable Sub LoadPivotGridData(ByVal DataSource As System.Data.DataTable)
        Try
            ' Indicar al PivotGrid que origen de datos usar
            Me.PivotGridControl1.DataSource = DataSource
            Me.PivotGridControl1.RefreshData()
            chartControl1.RefreshData()
        Catch ex As Exception
            Throw New Exception(String.Format("LoadPivotGridData: {0}{1}Ultimo UUID{2}", ex.Message, vbCrLf, LastUUID))
        Finally
            SetProgramMessageToFront("")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the chart side. Collapsing the split panel and hiding Panel1 always change together.
    ''' </summary>
    Public Sub ShowGraph()
        If SplitContainerControl1.IsPanelCollapsed Then
            ' Visualizar Graficas y opciones
            SplitContainerControl1.Collapsed = False
            Panel1.Visible = True
        Else
            ' Ocultar Graficas y opciones
            SplitContainerControl1.Collapsed = True
            Panel1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Columns are built from the ITypedList property descriptors, then each row's values are read
    ''' by column name. A source that is not an ITypedList, or is Nothing, yields an empty table
    ''' with no columns.
    ''' </summary>
    Protected Function ConvertPivotDrillDownDataSourceToDataTable(ByVal source As PivotDrillDownDataSource) As DataTable

        Dim table As New DataTable()
        Dim list As System.ComponentModel.ITypedList = source
        If list Is Nothing Then Return table

        For Each pd As PropertyDescriptor In list.GetItemProperties(Nothing)
            table.Columns.Add(pd.Name, pd.PropertyType)
        Next

        For i As Integer = 0 To source.RowCount - 1
            Dim row As New List(Of Object)()
            For Each column As DataColumn In table.Columns
                row.Add(source.GetValue(i, column.ColumnName))
            Next

            table.Rows.Add(row.ToArray())
        Next
        Return table
    End Function

#Region "Manejo And Resume Anual"
    ''' <summary>
    ''' This cannot be undone: Panel2 is disposed rather than hidden, and the split container then
    ''' fills the control. MaxHeight 1 limits selection to a single row, and ExpandAll shows every
    ''' group.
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
        SplitContainerControl1.Panel2.Dispose()
        SplitContainerControl1.Dock = DockStyle.Fill
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = False
        PivotGridControl1.OptionsSelection.MaxHeight = 1

    End Sub

    ''' <summary>
    ''' Lets a host rerun the drill-down for the current cell, for example after new data is loaded,
    ''' so AgrupacionIdList and FocuserRowChanged are refreshed without the user moving the focus.
    ''' </summary>
    Public Sub FocusedCellChanged()
        PivotGridControl1_FocusedCellChanged(Me, New System.EventArgs())
    End Sub

#End Region

#Region "Utilidades"

    ''' <summary>
    ''' Only a parent form of the eBookGeneralRibbonForm type gets the message. DoEvents lets that
    ''' form repaint before long work continues, and any error is swallowed so status updates never
    ''' interrupt loading.
    ''' </summary>
    Private Sub SetProgramMessageToFront(ByVal Message As String)
        Try
            Dim Win As LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm = TryCast(Me.ParentForm, LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm)
            If Win IsNot Nothing Then
                Win.SetProgramMessage(Message)
                Application.DoEvents()
            End If
        Catch

        End Try

    End Sub

#End Region

End Class
