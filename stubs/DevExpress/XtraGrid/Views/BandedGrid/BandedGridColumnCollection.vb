' Stand-in for DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumnCollection: the columns of a band.
Namespace DevExpress.XtraGrid.Views.BandedGrid
    Public Class BandedGridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of BandedGridColumn)

        Private ReadOnly Band As GridBand

        Public Sub New(band As GridBand)
            Me.Band = band
        End Sub

        Public Sub AddRange(columns As BandedGridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BandedGridColumn)
            item.OwnerBand = Band
            MyBase.InsertItem(index, item)
        End Sub
    End Class
End Namespace
