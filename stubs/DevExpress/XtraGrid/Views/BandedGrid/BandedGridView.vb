' Stand-in for DevExpress.XtraGrid.Views.BandedGrid.BandedGridView: a grid view whose columns sit under bands;
' its columns are shown as the grid's columns.
Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class BandedGridView
        Inherits DevExpress.XtraGrid.Views.Grid.GridView

        Public ReadOnly Property Bands As New GridBandCollection()
        Public ReadOnly Property OptionsBand As Object = New OptionBag()
    End Class
End Namespace
