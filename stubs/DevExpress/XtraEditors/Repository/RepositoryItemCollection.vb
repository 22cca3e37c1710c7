' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemCollection: the editors a grid's columns may use.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RepositoryItem)

        ''' <summary>Adds a new repository item of the editor kind named (e.g. "MemoEdit").</summary>
        Public Overloads Function Add(editorName As String) As RepositoryItem
            Dim t = GetType(RepositoryItem).Assembly.GetType("DevExpress.XtraEditors.Repository.RepositoryItem" & editorName, True)
            Dim item = CType(Activator.CreateInstance(t), RepositoryItem)
            Add(item)
            Return item
        End Function

        Public Sub AddRange(items As RepositoryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class
End Namespace
