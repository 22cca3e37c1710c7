' Stand-in for DevExpress.XtraReports.UI.BandCollection: the bands of a report.
Namespace DevExpress.XtraReports.UI
    Public Class BandCollection
        Inherits System.Collections.ObjectModel.Collection(Of Band)

        Public Sub AddRange(items As Band())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
