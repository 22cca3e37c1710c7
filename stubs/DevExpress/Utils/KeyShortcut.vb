' Stand-in for DevExpress.Utils.KeyShortcut: a key combination.
Namespace DevExpress.Utils
    Public Class KeyShortcut
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
    End Class
End Namespace
