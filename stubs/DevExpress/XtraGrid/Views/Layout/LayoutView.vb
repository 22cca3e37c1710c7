' Stand-in for DevExpress.XtraGrid.Views.Layout.LayoutView: a view showing each record as a card; here the records
' are shown as rows of the grid (one column per visible field).
Namespace DevExpress.XtraGrid.Views.Layout
    Public Class LayoutView
        Inherits DevExpress.XtraGrid.Views.Base.ColumnView

        Public Property CardMinSize As Size
        Public Property TemplateCard As LayoutViewCard
        Public ReadOnly Property HiddenItems As New List(Of DevExpress.XtraLayout.BaseLayoutItem)
        Public ReadOnly Property OptionsItemText As Object = New OptionBag()
        Public ReadOnly Property OptionsMultiRecordMode As Object = New OptionBag()
        Public Event CustomCardStyle As EventHandler(Of Events.LayoutViewCardStyleEventArgs)

        Friend Overrides Sub BuildGridColumns(g As DataGridView)
            Dim first = Grid IsNot g
            MyBase.BuildGridColumns(g)
            If first Then AddHandler g.RowPrePaint, AddressOf OnRowPrePaint
        End Sub

        ' The card colours asked for apply to the record's row.
        Private Sub OnRowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs)
            Dim a As New DevExpress.Utils.AppearanceObject()
            RaiseEvent CustomCardStyle(Me, New Events.LayoutViewCardStyleEventArgs(e.RowIndex, a))
            Dim back = If(a.BackColor <> Color.Empty, a.BackColor, If(a.BorderColor <> Color.Empty AndAlso a.BorderColor <> Color.Transparent, ControlPaint.LightLight(a.BorderColor), Color.Empty))
            If back <> Color.Empty Then Grid.Rows(e.RowIndex).DefaultCellStyle.BackColor = back
            If a.ForeColor <> Color.Empty Then Grid.Rows(e.RowIndex).DefaultCellStyle.ForeColor = a.ForeColor
        End Sub
    End Class
End Namespace
