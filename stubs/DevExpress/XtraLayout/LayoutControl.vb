' Stand-in for DevExpress.XtraLayout.LayoutControl: places each layout item's control at the item's place in the
' root group (stretched to the control's width), draws the captions and group frames, and hides hidden items.
Namespace DevExpress.XtraLayout
    Public Class LayoutControl
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Private _root As LayoutControlGroup
        Private _initializing As Boolean
        Private _arranging As Boolean
        Private ReadOnly Captions As New List(Of Tuple(Of String, Rectangle))
        Public ReadOnly Property HiddenItems As New List(Of BaseLayoutItem)
        Public ReadOnly Property OptionsView As Object = New OptionBag()
        Public ReadOnly Property OptionsCustomizationForm As Object = New OptionBag()
        Public ReadOnly Property OptionsItemText As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public Property StyleController As Object

        Public Sub New()
            DoubleBuffered = True
            Root = New LayoutControlGroup With {.GroupBordersVisible = False, .TextVisible = False}
        End Sub

        Public Property Root As LayoutControlGroup
            Get
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                If _root IsNot Nothing Then _root.Owner = Nothing
                _root = value
                If value IsNot Nothing Then value.Owner = Me
                PerformLayout()
            End Set
        End Property

        Public ReadOnly Property Items As List(Of BaseLayoutItem)
            Get
                Dim all As New List(Of BaseLayoutItem)
                Dim walk As Action(Of LayoutControlGroup) = Sub(g)
                                                               For Each i In g.Items
                                                                   all.Add(i)
                                                                   If TypeOf i Is LayoutControlGroup Then walk(CType(i, LayoutControlGroup))
                                                               Next
                                                           End Sub
                If _root IsNot Nothing Then walk(_root)
                Return all
            End Get
        End Property

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _initializing OrElse _arranging OrElse _root Is Nothing Then Return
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
            Captions.Clear()
            For Each h In HiddenItems.OfType(Of LayoutControlItem)()
                If h.Control IsNot Nothing Then h.Control.Visible = False
            Next
            ' The root gets at least its own height, so items below the client area are placed out
            ' of view. Panel scrolling is not switched on here, unlike a DevExpress LayoutControl,
            ' which shows scroll bars when its content does not fit.
            _root.Arrange(New Rectangle(0, 0, ClientSize.Width, Math.Max(ClientSize.Height, _root.Size.Height)), True, Captions, Me)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each c In Captions
                If c.Item1.EndsWith(ChrW(0)) Then
                    Dim caption = c.Item1.TrimEnd(ChrW(0))
                    Dim r = c.Item2
                    e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X + 2, r.Y + 2, r.Width - 5, r.Height - 5)
                    If caption <> "" Then TextRenderer.DrawText(e.Graphics, caption, New Font(Font, FontStyle.Bold), New Point(r.X + 8, r.Y + 6), ForeColor)
                Else
                    TextRenderer.DrawText(e.Graphics, c.Item1, Font, c.Item2, ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A single flag rather than a counter: the first EndUpdate or EndInit lays out again even
        ''' inside another Begin call, while DevExpress nests these calls and lays out only at the
        ''' outermost end.
        ''' </summary>
        Public Sub BeginUpdate()
            _initializing = True
        End Sub

        Public Sub EndUpdate()
            _initializing = False
            PerformLayout()
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            _initializing = False
            PerformLayout()
        End Sub
    End Class
End Namespace
