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
        Public ReadOnly Property OptionsSingleRecordMode As Object = New OptionBag()
        Public ReadOnly Property OptionsCarouselMode As Object = New OptionBag()
        Public ReadOnly Property OptionsHeaderPanel As Object = New OptionBag()
    End Class
End Namespace
