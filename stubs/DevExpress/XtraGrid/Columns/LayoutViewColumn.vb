' Stand-in for DevExpress.XtraGrid.Columns.LayoutViewColumn: a column of a LayoutView; shown when its field is in the card.
Namespace DevExpress.XtraGrid.Columns
    Public Class LayoutViewColumn
        Inherits GridColumn

        Private _field As DevExpress.XtraGrid.Views.Layout.LayoutViewField
        Public ReadOnly Property OptionsField As Object = New OptionBag()

        Public Property LayoutViewField As DevExpress.XtraGrid.Views.Layout.LayoutViewField
            Get
                Return _field
            End Get
            Set(value As DevExpress.XtraGrid.Views.Layout.LayoutViewField)
                _field = value
                If Not Visible Then Visible = True
            End Set
        End Property
    End Class
End Namespace
