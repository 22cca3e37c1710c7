' Stand-in for DevExpress.XtraBars.Ribbon.RibbonControl: a tab per visible page, each a tool strip of its groups' items
' (large items with the image above the caption), the page header's items in a strip above; item clicks raise ItemClick.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly Tabs As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly Header As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private _initializing As Boolean
        Public ReadOnly Property Pages As New RibbonPageCollection()
        Public ReadOnly Property Items As New BarItems(Me)
        Public ReadOnly Property PageCategories As New List(Of RibbonPageCategory)
        Public ReadOnly Property Categories As New List(Of BarManagerCategory)
        Public ReadOnly Property RepositoryItems As New DevExpress.XtraEditors.Repository.RepositoryItemCollection()
        Public ReadOnly Property PageHeaderItemLinks As New BarItemLinkCollection()
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem()
        Public ReadOnly Property SearchEditItem As New BarEditItem()
        Public ReadOnly Property Toolbar As Object = New OptionBag()
        Public ReadOnly Property ApplicationButtonImageOptions As Object = New OptionBag()
        Public Property Images As Object
        Public Property ApplicationButtonDropDownControl As Object
        Public Property LargeImages As Object
        Public Property MaxItemId As Integer
        Public Property ShowApplicationButton As DevExpress.Utils.DefaultBoolean
        Public Property ApplicationIcon As Bitmap
        Public Property RibbonStyle As RibbonControlStyle
        Public Property StatusBar As RibbonStatusBar
        Public Property Minimized As Boolean
        Public Event ItemClick As EventHandler(Of ItemClickEventArgs)
        Public Event SelectedPageChanged As EventHandler

        Public Sub New()
            Dock = DockStyle.Top
            Height = 120
            Controls.Add(Tabs)
            Controls.Add(Header)
            ' Only the ribbon's own pages are watched, so changes to PageCategories or their pages
            ' show only after the next rebuild, whereas DevExpress shows them at once.
            AddHandler Pages.Changed, Sub() Rebuild()
            AddHandler Tabs.SelectedIndexChanged, Sub() RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        Public Property SelectedPage As RibbonPage
            Get
                Return TryCast(Tabs.SelectedTab?.Tag, RibbonPage)
            End Get
            Set(value As RibbonPage)
                ' Before the handle exists there are no tabs, so a page set then is dropped here,
                ' while DevExpress keeps it as the selected page.
                Dim t = Tabs.TabPages.Cast(Of TabPage).FirstOrDefault(Function(p) p.Tag Is value)
                If t IsNot Nothing Then Tabs.SelectedTab = t
            End Set
        End Property

        ''' <summary>All pages: its own and those of its categories.</summary>
        Friend Function AllPages() As IEnumerable(Of RibbonPage)
            Return Pages.Concat(PageCategories.Where(Function(c) c.Visible).SelectMany(Function(c) c.Pages))
        End Function

        Friend Sub Rebuild()
            If _initializing OrElse Not IsHandleCreated Then Return
            Dim selected = SelectedPage
            Tabs.TabPages.Clear()
            For Each p In AllPages().Where(Function(x) x.Visible)
                Dim tab As New TabPage(p.Text) With {.Tag = p}
                Dim strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .ImageScalingSize = New Size(32, 32), .AutoSize = False}
                ' Groups are set apart only by separators, whereas DevExpress also draws each
                ' group's caption.
                For Each g In p.Groups.Where(Function(x) x.Visible)
                    If strip.Items.Count > 0 Then strip.Items.Add(New ToolStripSeparator())
                    For Each l In g.ItemLinks
                        If l.Item.Manager Is Nothing Then l.Item.Manager = Me
                    Next
                    strip.Items.AddRange(g.ItemLinks.CreateStripItems(True).ToArray())
                Next
                tab.Controls.Add(strip)
                Tabs.TabPages.Add(tab)
            Next
            If selected IsNot Nothing Then SelectedPage = selected
            Header.Items.Clear()
            For Each l In PageHeaderItemLinks
                If l.Item.Manager Is Nothing Then l.Item.Manager = Me
            Next
            Header.Items.AddRange(PageHeaderItemLinks.CreateStripItems(False).ToArray())
            Header.Visible = Header.Items.Count > 0
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Rebuild()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub
    End Class
End Namespace
