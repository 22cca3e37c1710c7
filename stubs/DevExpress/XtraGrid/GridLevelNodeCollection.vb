' Stand-in for DevExpress.XtraGrid.GridLevelNodeCollection: child levels of a grid level.
Namespace DevExpress.XtraGrid
    Public Class GridLevelNodeCollection
        Inherits List(Of GridLevelNode)

        Public Shadows Sub AddRange(nodes As GridLevelNode())
            MyBase.AddRange(nodes)
        End Sub
    End Class
End Namespace
