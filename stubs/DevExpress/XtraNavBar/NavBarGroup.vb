' Stand-in for DevExpress.XtraNavBar.NavBarGroup: a captioned, collapsible section of a nav bar holding item links or a
' control container.
Namespace DevExpress.XtraNavBar
    Public Class NavBarGroup
        Inherits System.ComponentModel.Component

        Private _expanded As Boolean
        Public Property Name As String
        Public Property Caption As String = ""
        Public Property GroupStyle As NavBarGroupStyle
        Public Property GroupClientHeight As Integer = 100
        Public Property ControlContainer As NavBarGroupControlContainer
        Public Property NavigationPaneVisible As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Hint As String
        Public Property Tag As Object
        Public ReadOnly Property ItemLinks As New List(Of NavBarItemLink)
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Friend Owner As NavBarControl

        Public Sub New()
        End Sub

        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                Owner?.PerformLayout()
            End Set
        End Property

        Public Sub AddItem(item As NavBarItem)
            ItemLinks.Add(New NavBarItemLink(item))
        End Sub
    End Class
End Namespace
