' Stand-in for DevExpress.XtraGrid.Views.BandedGrid.GridBand: a captioned set of columns of a banded view.
Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class GridBand
        Inherits System.ComponentModel.Component

        Public Property Name As String
        Public Property Caption As String = ""
        Public Property Width As Integer
        Public Property VisibleIndex As Integer
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Public ReadOnly Property Columns As New BandedGridColumnCollection(Me)
        ''' <summary>
        ''' An untyped bag here, unlike DevExpress's typed appearance object.
        ''' </summary>
        Public ReadOnly Property AppearanceHeader As Object = New OptionBag()
        Public ReadOnly Property OptionsBand As Object = New OptionBag()
    End Class
End Namespace
