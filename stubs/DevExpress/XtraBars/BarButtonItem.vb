' Stand-in for DevExpress.XtraBars.BarButtonItem: a clickable button of a bar or ribbon (optionally a check or drop-down button).
Namespace DevExpress.XtraBars
    ''' <summary>
    ''' Shows as a ToolStripButton whose Checked follows Down, and with the Check style each click
    ''' toggles Down and raises DownChanged. A DropDown button whose control is a PopupMenu becomes
    ''' a split button, which refills its drop-down from the menu's links each time it opens.
    ''' </summary>
    Public Class BarButtonItem
        Inherits BarItem

        Private _down As Boolean
        Public Property ButtonStyle As BarButtonStyle
        Public Property GroupIndex As Integer
        Public Property DropDownControl As Object
        Public Event DownChanged As EventHandler(Of ItemClickEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(manager As BarManager, caption As String, Optional imageIndex As Integer = -1)
            Me.Manager = manager : Me.Caption = caption : Me.ImageIndex = imageIndex
        End Sub

        Public Property Down As Boolean
            Get
                Return _down
            End Get
            Set(value As Boolean)
                _down = value
                For Each v In Views.OfType(Of ToolStripButton) : v.Checked = value : Next
            End Set
        End Property

        Friend Overrides Function CreateStripItem(link As BarItemLink, large As Boolean) As ToolStripItem
            If ButtonStyle = BarButtonStyle.DropDown AndAlso TypeOf DropDownControl Is PopupMenu Then
                Dim dd As New ToolStripSplitButton()
                AddHandler dd.ButtonClick, Sub() OnClick(link)
                AddHandler dd.DropDownOpening, Sub()
                                                   dd.DropDownItems.Clear()
                                                   dd.DropDownItems.AddRange(CType(DropDownControl, PopupMenu).ItemLinks.CreateStripItems(False).ToArray())
                                               End Sub
                dd.DropDownItems.Add(New ToolStripSeparator())
                Return dd
            End If
            Dim b = CType(MyBase.CreateStripItem(link, large), ToolStripButton)
            b.Checked = _down
            If ButtonStyle = BarButtonStyle.Check Then AddHandler b.Click, Sub()
                                                                               Down = Not Down
                                                                               RaiseEvent DownChanged(Me, New ItemClickEventArgs(Me, link))
                                                                           End Sub
            Return b
        End Function
    End Class
End Namespace
