' Stand-in for DevExpress.XtraNavBar.NavBarItem: a command of a navigation bar; a click on its link raises LinkClicked.
Namespace DevExpress.XtraNavBar
    Public Class NavBarItem
        Inherits System.ComponentModel.Component

        Public Property Name As String
        Public Property Caption As String = ""
        Public Property Hint As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property LargeImageIndex As Integer = -1
        Public Property SmallImage As Image
        Public Property LargeImage As Image
        Public Property Tag As Object
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public Event LinkClicked As EventHandler(Of NavBarLinkEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub

        Friend Sub RaiseLinkClicked(link As NavBarItemLink)
            RaiseEvent LinkClicked(Me, New NavBarLinkEventArgs(link))
        End Sub
    End Class
End Namespace
