' Stand-in for DevExpress.XtraNavBar.NavBarControl: a vertical bar of groups; each group has a caption button that
' expands it, and shows its links (clicks raise the item's LinkClicked) or its control container.
Namespace DevExpress.XtraNavBar
    Public Class NavBarControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly Parts As New List(Of Control)
        Private _active As NavBarGroup
        Private _arranging As Boolean
        Public ReadOnly Property Groups As New NavBarGroupCollection(Me)
        Public ReadOnly Property Items As New List(Of NavBarItem)
        Public ReadOnly Property OptionsNavPane As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property ContentButtonHint As String
        Public Property PaintStyleKind As Object
        Public Property StoreDefaultPaintStyleName As Boolean
        ''' <summary>
        ''' View and PaintStyleKind are only held here: groups are always drawn as stacked header
        ''' buttons with their links below, while DevExpress draws by the chosen view, such as a
        ''' navigation pane showing one active group.
        ''' </summary>
        Public Property View As Object
        Public Property SmallImages As Object
        Public Property LargeImages As Object
        Public Event ActiveGroupChanged As EventHandler

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Property ActiveGroup As NavBarGroup
            Get
                Return If(_active, Groups.FirstOrDefault())
            End Get
            Set(value As NavBarGroup)
                _active = value
                If value IsNot Nothing Then value.Expanded = True
                RaiseEvent ActiveGroupChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _arranging Then Return
            _arranging = True
            SuspendLayout()
            Try
                Arrange()
            Finally
                ResumeLayout(False)
                _arranging = False
            End Try
        End Sub

        Private Sub Arrange()
            For Each p In Parts
                Controls.Remove(p) : p.Dispose()
            Next
            Parts.Clear()
            Dim y = 0
            Dim w = ClientSize.Width
            For Each g In Groups.Where(Function(x) x.Visible)
                Dim grp = g
                Dim header As New Button With {.Text = g.Caption, .Bounds = New Rectangle(0, y, w, 26), .TextAlign = ContentAlignment.MiddleLeft, .FlatStyle = FlatStyle.Flat}
                AddHandler header.Click, Sub()
                                             grp.Expanded = Not grp.Expanded
                                             If grp.Expanded Then ActiveGroup = grp
                                         End Sub
                Parts.Add(header) : Controls.Add(header)
                y += 26
                If g.ControlContainer IsNot Nothing Then g.ControlContainer.Visible = g.Expanded
                If Not g.Expanded Then Continue For
                If g.GroupStyle = NavBarGroupStyle.ControlContainer AndAlso g.ControlContainer IsNot Nothing Then
                    If g.ControlContainer.Parent IsNot Me Then Controls.Add(g.ControlContainer)
                    g.ControlContainer.Bounds = New Rectangle(0, y, w, g.GroupClientHeight)
                    y += g.GroupClientHeight
                Else
                    For Each l In g.ItemLinks.Where(Function(x) x.Item IsNot Nothing AndAlso x.Item.Visible)
                        Dim link = l
                        Dim ll As New LinkLabel With {.Text = l.Caption, .Bounds = New Rectangle(12, y + 2, w - 12, 20), .Enabled = l.Item.Enabled}
                        AddHandler ll.LinkClicked, Sub() link.Item.RaiseLinkClicked(link)
                        Parts.Add(ll) : Controls.Add(ll)
                        y += 22
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' BeginInit does nothing here, so adding groups during initialization lays out the bar
        ''' each time; DevExpress holds updates until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            PerformLayout()
        End Sub
    End Class
End Namespace
