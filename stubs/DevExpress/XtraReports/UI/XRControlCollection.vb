' Stand-in for DevExpress.XtraReports.UI.XRControlCollection: the controls of a band.
Namespace DevExpress.XtraReports.UI
    Public Class XRControlCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRControl)

        Public Sub AddRange(items As XRControl())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
