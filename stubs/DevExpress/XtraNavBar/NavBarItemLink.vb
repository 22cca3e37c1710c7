' Stand-in for DevExpress.XtraNavBar.NavBarItemLink: a nav bar item shown in a group.
Namespace DevExpress.XtraNavBar
    Public Class NavBarItemLink
        Public Property Item As NavBarItem

        Public Sub New()
        End Sub

        Public Sub New(item As NavBarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Caption As String
            Get
                Return If(Item?.Caption, "")
            End Get
        End Property
    End Class
End Namespace
