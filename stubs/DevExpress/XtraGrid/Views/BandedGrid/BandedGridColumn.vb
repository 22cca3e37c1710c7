' Stand-in for DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn: a grid column placed under a band.
Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class BandedGridColumn
        Inherits DevExpress.XtraGrid.Columns.GridColumn

        Public Property OwnerBand As GridBand
        Public Property RowIndex As Integer
    End Class
End Namespace
