' Stand-in for DevExpress.XtraBars.BarItemLink: one appearance of a bar item in a bar, menu or ribbon group.
Namespace DevExpress.XtraBars
    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Property UserCaption As String
        Public Property KeyTip As String
        Public Property Visible As Boolean = True

        Public Sub New(item As BarItem, Optional beginGroup As Boolean = False)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub

        Public ReadOnly Property Caption As String
            Get
                Return If(String.IsNullOrEmpty(UserCaption), Item.Caption, UserCaption)
            End Get
        End Property
    End Class
End Namespace
