' Stand-in for DevExpress.XtraReports.UI.XRBindingCollection: the data bindings of a report control.
Namespace DevExpress.XtraReports.UI
    Public Class XRBindingCollection
        Inherits System.Collections.ObjectModel.Collection(Of XRBinding)

        Public Sub AddRange(items As XRBinding())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
