' Stand-in for DevExpress.XtraGrid.Columns.GridColumn: a column of a grid view (field, caption, visibility, order,
' editor and display format); turned into a DataGridView column when the grid shows its data.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Columns
    Public Class GridColumn
        Inherits System.ComponentModel.Component

        Private _visible As Boolean = False
        Private _visibleIndex As Integer = -1
        Public Property Name As String
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Width As Integer = 75
        Public Property MinWidth As Integer
        Public Property MaxWidth As Integer
        Public Property Tag As Object
        Public Property ToolTip As String
        Public Property ColumnEdit As RepositoryItem
        Public Property DisplayFormat As New DevExpress.Utils.FormatInfo()
        Public Property GroupFormat As New DevExpress.Utils.FormatInfo()
        Public Property UnboundType As DevExpress.Data.UnboundColumnType
        Public Property UnboundExpression As String
        Public Property SortOrder As DevExpress.Data.ColumnSortOrder
        Public Property GroupIndex As Integer = -1
        Public Property GroupInterval As ColumnGroupInterval
        Public Property ImageIndex As Integer = -1
        Public Property CustomizationCaption As String
        Public Property ShowButtonMode As DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum
        Public ReadOnly Property Summary As New GridSummaryItemCollection()

        ''' <summary>The column's (first) total; made on first use.</summary>
        Public ReadOnly Property SummaryItem As GridColumnSummaryItem
            Get
                Dim s = Summary.OfType(Of GridColumnSummaryItem)().FirstOrDefault()
                If s Is Nothing Then s = New GridColumnSummaryItem() With {.FieldName = FieldName} : Summary.Add(s)
                Return s
            End Get
        End Property
        Public ReadOnly Property AppearanceCell As Object = New OptionBag()
        Public ReadOnly Property AppearanceHeader As Object = New OptionBag()
        Public ReadOnly Property OptionsColumn As Object = New OptionBag()
        Public ReadOnly Property OptionsFilter As Object = New OptionBag()
        Public ReadOnly Property OptionsEditForm As Object = New OptionBag()
        Friend Property View As ColumnView

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value AndAlso _visibleIndex < 0 Then _visibleIndex = If(View Is Nothing, 0, View.Columns.Where(Function(c) c.Visible AndAlso c IsNot Me).Select(Function(c) c.VisibleIndex + 1).DefaultIfEmpty(0).Max())
                If Not value Then _visibleIndex = -1
                Changed()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                Changed()
            End Set
        End Property

        Public ReadOnly Property ColumnType As Type
            Get
                ' An unbound column gets Object here, whatever its UnboundType, where DevExpress
                ' derives the type from UnboundType.
                Dim p = View?.GridControl?.Binding.GetItemProperties(Nothing)?.Find(FieldName, True)
                Return If(p Is Nothing, GetType(Object), p.PropertyType)
            End Get
        End Property

        ''' <summary>Unbound: an UnboundType other than Bound and a FieldName that names no field of the data source.</summary>
        Public ReadOnly Property IsUnbound As Boolean
            Get
                Return UnboundType <> DevExpress.Data.UnboundColumnType.Bound AndAlso View?.GridControl?.Binding.GetItemProperties(Nothing)?.Find(FieldName, True) Is Nothing
            End Get
        End Property

        ''' <summary>Value of an unbound column: the view's CustomUnboundColumnData handler gives it.</summary>
        Friend Function UnboundValue(rowHandle As Integer) As Object
            Dim gv = TryCast(View, Views.Grid.GridView)
            Return If(gv Is Nothing, Nothing, gv.GetUnboundValue(Me, rowHandle))
        End Function

        Private Sub Changed()
            If View?.GridControl IsNot Nothing Then View.GridControl.Rebuild()
        End Sub

        ''' <summary>
        ''' Does nothing here, where DevExpress sizes the column to fit its contents.
        ''' </summary>
        Public Sub BestFit()
        End Sub

        Friend Function CreateGridColumn() As DataGridViewColumn
            Dim type = ColumnType
            Dim c As DataGridViewColumn
            If TypeOf ColumnEdit Is RepositoryItemCheckEdit OrElse (ColumnEdit Is Nothing AndAlso type Is GetType(Boolean)) Then
                c = New DataGridViewCheckBoxColumn()
            ElseIf TypeOf ColumnEdit Is RepositoryItemPictureEdit OrElse type Is GetType(Byte()) OrElse GetType(Image).IsAssignableFrom(type) Then
                c = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
            Else
                c = New DataGridViewTextBoxColumn()
            End If
            c.Name = If(Name, FieldName)
            If Not IsUnbound Then c.DataPropertyName = FieldName
            c.HeaderText = If(String.IsNullOrEmpty(Caption), FieldName, Caption)
            c.Width = If(Width > 0, Width, 75)
            c.Tag = Me
            c.ToolTipText = ToolTip
            ' Unbound columns are always read-only here, where DevExpress lets them be edited and
            ' passes the new value to CustomUnboundColumnData.
            If IsUnbound OrElse Object.Equals(ColumnView.Opt(OptionsColumn, "AllowEdit"), False) OrElse Object.Equals(ColumnView.Opt(OptionsColumn, "ReadOnly"), True) Then c.ReadOnly = True
            If ColumnEdit IsNot Nothing AndAlso ColumnEdit.ReadOnly Then c.ReadOnly = True
            ' The grid sorts its data source's rows: an unbound column (a check-mark selection) has no data to sort by.
            If IsUnbound Then c.SortMode = DataGridViewColumnSortMode.NotSortable
            Return c
        End Function
    End Class
End Namespace
