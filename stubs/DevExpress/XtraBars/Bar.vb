' Stand-in for DevExpress.XtraBars.Bar: a toolbar, main menu or status bar of a BarManager, shown as a tool strip
' in the dock control of its DockStyle.
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Holds its settings until its BarManager calls CreateStrip. CreateStrip builds a StatusStrip
    ''' for the bottom, a MenuStrip for the manager's main menu, or else a gripless ToolStrip. It
    ''' fills the strip from LinksPersistInfo and then ItemLinks, and gives items with no manager
    ''' the bar's manager. AddItem and AddItems ask the manager to rebuild. Visible reaches only the
    ''' last strip built.
    ''' </summary>
    Public Class Bar
        Inherits System.ComponentModel.Component

        Private _visible As Boolean = True
        Friend Strip As ToolStrip
        Public Property BarName As String
        Public Property Text As String
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property DockRow As Integer
        Public Property DockCol As Integer
        Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
        Public Property FloatLocation As Point
        Public Property Manager As BarManager
        Public ReadOnly Property OptionsBar As Object = New OptionBag()
        Public ReadOnly Property BarAppearance As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection()

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, Optional name As String = Nothing)
            Me.Manager = manager : BarName = name : Text = name
            manager?.Bars.Add(Me)
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Strip IsNot Nothing Then Strip.Visible = value
            End Set
        End Property

        Public Sub AddItem(item As BarItem)
            ItemLinks.Add(item)
            Manager?.Rebuild()
        End Sub

        Public Sub AddItems(items As BarItem())
            ItemLinks.AddRange(items)
            Manager?.Rebuild()
        End Sub

        Friend Function CreateStrip() As ToolStrip
            Dim s As ToolStrip = If(DockStyle = BarDockStyle.Bottom, New StatusStrip(), New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden})
            If Manager IsNot Nothing AndAlso Manager.MainMenu Is Me Then s = New MenuStrip()
            s.Dock = If(DockStyle = BarDockStyle.Bottom, System.Windows.Forms.DockStyle.Bottom, If(DockStyle = BarDockStyle.Left, System.Windows.Forms.DockStyle.Left, If(DockStyle = BarDockStyle.Right, System.Windows.Forms.DockStyle.Right, System.Windows.Forms.DockStyle.Top)))
            s.Text = Text
            s.Visible = _visible
            Dim all As New BarItemLinkCollection()
            For Each p In LinksPersistInfo
                all.Add(New BarItemLink(p.Item, p.BeginGroup) With {.UserCaption = p.UserCaption})
            Next
            For Each l In ItemLinks
                all.Add(l)
            Next
            For Each l In all
                If l.Item.Manager Is Nothing Then l.Item.Manager = Manager
            Next
            s.Items.AddRange(all.CreateStripItems(False).ToArray())
            Strip = s
            Return s
        End Function
    End Class
End Namespace
