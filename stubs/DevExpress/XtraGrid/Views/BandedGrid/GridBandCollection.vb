' Stand-in for DevExpress.XtraGrid.Views.BandedGrid.GridBandCollection: the bands of a banded view.
Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class GridBandCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridBand)

        Public Sub AddRange(bands As GridBand())
            For Each b In bands
                Add(b)
            Next
        End Sub
    End Class
End Namespace
