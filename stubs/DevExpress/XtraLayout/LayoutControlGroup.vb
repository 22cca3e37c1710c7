' Stand-in for DevExpress.XtraLayout.LayoutControlGroup: a group of layout items (optionally framed with a caption);
' its items' locations are inside the group's content area.
Namespace DevExpress.XtraLayout
    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As LayoutGroupItemCollection
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property Expanded As Boolean = True
        Public Property AllowHide As Boolean = True
        Public Property AllowDrawBackground As Boolean = True
        Public ReadOnly Property OptionsItemText As Object = New OptionBag()
        Public ReadOnly Property AppearanceGroup As Object = New OptionBag()
        Friend Owner As LayoutControl

        Public Sub New()
            Items = New LayoutGroupItemCollection(Me)
        End Sub

        Friend Overrides Sub NotifyChanged()
            If Owner IsNot Nothing Then Owner.PerformLayout() Else Parent?.NotifyChanged()
        End Sub

        Public Function AddItem(Optional text As String = "", Optional control As Control = Nothing) As LayoutControlItem
            Dim i As New LayoutControlItem With {.Text = text, .Control = control}
            Items.Add(i)
            Return i
        End Function

        Private ReadOnly Property ContentOffset As Point
            Get
                If GroupBordersVisible Then Return If(TextVisible, New Point(10, 30), New Point(10, 10))
                Return If(EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.False, Point.Empty, New Point(10, 10))
            End Get
        End Property

        ''' <summary>
        ''' Expanded is ignored, so a group set to collapsed still places and shows its items,
        ''' unlike DevExpress, which hides a collapsed group's content.
        ''' </summary>
        Friend Overrides Sub Arrange(bounds As Rectangle, shown As Boolean, captions As List(Of Tuple(Of String, Rectangle)), owner As Control)
            Dim showMe = shown AndAlso IsShown
            If showMe AndAlso GroupBordersVisible Then captions.Add(Tuple.Create(If(TextVisible, Text, "") & ChrW(0), bounds))
            Dim off = ContentOffset
            Dim sx = If(Size.Width > 0, bounds.Width / CDbl(Size.Width), 1.0)
            For Each i In Items
                Dim r As New Rectangle(bounds.X + CInt((off.X + i.Location.X) * sx), bounds.Y + off.Y + i.Location.Y, CInt(i.Size.Width * sx), i.Size.Height)
                i.Arrange(r, showMe AndAlso i.IsShown, captions, owner)
            Next
        End Sub
    End Class
End Namespace
