' Stand-in for DevExpress.XtraEditors.Controls.EditorButtonCollection: the buttons of a button editor.
Namespace DevExpress.XtraEditors.Controls
    Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)

        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
    End Class
End Namespace
