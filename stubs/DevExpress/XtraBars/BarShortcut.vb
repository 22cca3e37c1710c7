' Stand-in for DevExpress.XtraBars.BarShortcut: the key combination of a bar item.
Namespace DevExpress.XtraBars
    Public Class BarShortcut
        Public ReadOnly Property Key As Keys

        Public Sub New(key As Keys)
            Me.Key = key
        End Sub

        Public Sub New(shortcut As Shortcut)
            Me.Key = CType(shortcut, Keys)
        End Sub
    End Class
End Namespace
