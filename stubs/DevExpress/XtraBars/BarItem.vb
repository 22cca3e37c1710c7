' Stand-in for DevExpress.XtraBars.BarItem: a command of a bar, menu or ribbon; each link shows it as a tool strip item,
' and a click raises ItemClick (on the item and on its manager).
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Keeps a list of the tool strip items that show it, one made per link by CreateView, and
    ''' pushes later changes of Caption, Enabled, Visibility and Hint to each of them; an item
    ''' leaves the list when it is disposed. CreateView uses the link's caption, except for hosted
    ''' editors, and shows the item only if Visibility is Always or OnlyInRuntime and the link is
    ''' visible. Its tool tip is Hint, or else the joined super tip text. The image comes from Glyph
    ''' or ImageOptions before an index into the manager's or ribbon's list, and an out-of-range
    ''' index gives none. A click raises ItemClick on the item and then on its manager or ribbon.
    ''' </summary>
    Public Class BarItem
        Inherits System.ComponentModel.Component

        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility = BarItemVisibility.Always
        Private _hint As String
        Friend ReadOnly Views As New List(Of ToolStripItem)
        Public Property Name As String
        Public Property Id As Integer
        Public Property Tag As Object
        Public Property Glyph As Image
        Public Property LargeGlyph As Image
        Public Property ImageIndex As Integer = -1
        Public Property LargeImageIndex As Integer = -1
        Public Property ImageIndexDisabled As Integer = -1
        Public Property LargeImageIndexDisabled As Integer = -1
        Public Property Description As String
        Public Property SuperTip As DevExpress.Utils.SuperToolTip
        Public Property PaintStyle As BarItemPaintStyle
        Public Property Alignment As BarItemLinkAlignment
        Public Property Border As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property Category As BarManagerCategory
        Public Property CategoryGuid As Guid
        Public Property RibbonStyle As Ribbon.RibbonItemStyles
        Public Property Manager As Object
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property ItemAppearance As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public Event ItemClick As EventHandler(Of ItemClickEventArgs)

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, "")
                For Each v In Views.Where(Function(x) TypeOf x IsNot ToolStripControlHost) : v.Text = _caption : Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each v In Views : v.Enabled = value : Next
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                For Each v In Views : v.Visible = IsShown : Next
            End Set
        End Property

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = value
                For Each v In Views : v.ToolTipText = value : Next
            End Set
        End Property

        Friend ReadOnly Property IsShown As Boolean
            Get
                Return _visibility = BarItemVisibility.Always OrElse _visibility = BarItemVisibility.OnlyInRuntime
            End Get
        End Property

        ''' <summary>The image to show: the glyph, the ImageOptions image, or the manager's image list entry.</summary>
        Friend Function Image(large As Boolean) As Image
            Dim bag = CType(ImageOptions, OptionBag)
            Dim img = If(large, If(LargeGlyph, TryCast(bag.Value("LargeImage"), Image)), Nothing)
            img = If(img, If(Glyph, TryCast(bag.Value("Image"), Image)))
            If img IsNot Nothing Then Return img
            Dim idx = If(large AndAlso LargeImageIndex >= 0, LargeImageIndex, ImageIndex)
            Dim list = If(TypeOf Manager Is BarManager, If(large AndAlso LargeImageIndex >= 0, CType(Manager, BarManager).LargeImages, CType(Manager, BarManager).Images),
                          If(TypeOf Manager Is Ribbon.RibbonControl, If(large AndAlso LargeImageIndex >= 0, CType(Manager, Ribbon.RibbonControl).LargeImages, CType(Manager, Ribbon.RibbonControl).Images), Nothing))
            Return ImageAt(list, idx)
        End Function

        Friend Shared Function ImageAt(list As Object, index As Integer) As Image
            If index < 0 Then Return Nothing
            Dim il = If(TryCast(list, ImageList), TryCast(list, DevExpress.Utils.ImageCollection)?.ImageList)
            If il Is Nothing OrElse index >= il.Images.Count Then Return Nothing
            Return il.Images(index)
        End Function

        ''' <summary>Makes the tool strip item that shows this item for a link.</summary>
        Friend Function CreateView(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim v = CreateStripItem(link, large)
            ' A hosted editor (BarEditItem) keeps its own text: the caption is not its value.
            If TypeOf v IsNot ToolStripControlHost Then v.Text = link.Caption
            v.Enabled = _enabled
            v.Visible = IsShown AndAlso link.Visible
            v.ToolTipText = If(_hint, SuperTip?.ToString())
            v.Tag = link
            Dim img = Image(large)
            If img IsNot Nothing Then v.Image = img
            v.DisplayStyle = If(img Is Nothing, ToolStripItemDisplayStyle.Text, If(PaintStyle = BarItemPaintStyle.Standard AndAlso Not large AndAlso img IsNot Nothing AndAlso TypeOf Me IsNot BarStaticItem, ToolStripItemDisplayStyle.ImageAndText, ToolStripItemDisplayStyle.ImageAndText))
            If large Then v.TextImageRelation = TextImageRelation.ImageAboveText : v.ImageScaling = ToolStripItemImageScaling.None
            If Alignment = BarItemLinkAlignment.Right OrElse Alignment = BarItemLinkAlignment.Far Then v.Alignment = ToolStripItemAlignment.Right
            Views.Add(v)
            AddHandler v.Disposed, Sub() Views.Remove(v)
            Return v
        End Function

        Friend Overridable Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            Dim b As New ToolStripButton()
            AddHandler b.Click, Sub() OnClick(link)
            Return b
        End Function

        Protected Friend Sub OnClick(link As BarItemLink)
            Dim e As New ItemClickEventArgs(Me, link)
            RaiseEvent ItemClick(Me, e)
            TryCast(Manager, BarManager)?.RaiseItemClick(e)
            TryCast(Manager, Ribbon.RibbonControl)?.RaiseItemClick(e)
        End Sub

        Public Sub PerformClick()
            OnClick(New BarItemLink(Me))
        End Sub

    End Class
End Namespace
