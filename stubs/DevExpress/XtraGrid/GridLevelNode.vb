' Stand-in for DevExpress.XtraGrid.GridLevelNode: a master-detail level (relation name and its view); held only.
Namespace DevExpress.XtraGrid
    Public Class GridLevelNode
        Public Property RelationName As String
        Public Property LevelTemplate As Views.Base.BaseView
        Public ReadOnly Property Nodes As New GridLevelNodeCollection()
    End Class
End Namespace
