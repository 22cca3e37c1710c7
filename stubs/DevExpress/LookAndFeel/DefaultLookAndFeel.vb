' Stand-in for DevExpress.LookAndFeel.DefaultLookAndFeel: the application's default skin (held only).
Namespace DevExpress.LookAndFeel
    Public Class DefaultLookAndFeel
        Inherits System.ComponentModel.Component

        Public ReadOnly Property LookAndFeel As Object = New OptionBag()

        Public Sub New()
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub
    End Class
End Namespace
