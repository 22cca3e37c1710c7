' Stand-in for DevExpress.XtraPivotGrid.PivotGridFieldCollection: the fields of a pivot grid.
Namespace DevExpress.XtraPivotGrid
    Public Class PivotGridFieldCollection
        Inherits System.Collections.ObjectModel.Collection(Of PivotGridField)

        Public Sub AddRange(fields As PivotGridField())
            For Each f In fields
                Add(f)
            Next
        End Sub
    End Class
End Namespace
