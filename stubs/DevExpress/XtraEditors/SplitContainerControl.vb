' Stand-in for DevExpress.XtraEditors.SplitContainerControl: two panels with a movable splitter between them
' (side by side when Horizontal, stacked otherwise).
Namespace DevExpress.XtraEditors
    Public Class SplitContainerControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly Split As New SplitContainer With {.Dock = DockStyle.Fill}
        Private _position As Integer = -1
        Private _collapsed As Boolean
        Public ReadOnly Property Panel1 As New SplitGroupPanel With {.Dock = DockStyle.Fill}
        Public ReadOnly Property Panel2 As New SplitGroupPanel With {.Dock = DockStyle.Fill}
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Private _collapsePanel As SplitCollapsePanel

        Public Property CollapsePanel As SplitCollapsePanel
            Get
                Return _collapsePanel
            End Get
            Set(value As SplitCollapsePanel)
                _collapsePanel = value
                Collapsed = _collapsed
            End Set
        End Property
        Public Event SplitterPositionChanged As EventHandler

        Public Sub New()
            Size = New Size(300, 200)
            Split.Panel1.Controls.Add(Panel1)
            Split.Panel2.Controls.Add(Panel2)
            Controls.Add(Split)
            AddHandler Split.SplitterMoved, Sub() RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
        End Sub

        Public Property Horizontal As Boolean
            Get
                Return Split.Orientation = Orientation.Vertical
            End Get
            Set(value As Boolean)
                Split.Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                ' This stub always gives the size of Panel1; in DevExpress, when FixedPanel is
                ' Panel2, the position is the size of Panel2 instead.
                Return Split.SplitterDistance
            End Get
            Set(value As Integer)
                _position = value
                Try
                    If value > 0 Then Split.SplitterDistance = value
                Catch ex As InvalidOperationException
                Catch ex As ArgumentOutOfRangeException
                End Try
            End Set
        End Property

        Public Property FixedPanel As SplitFixedPanel
            Get
                Return CType(Split.FixedPanel, SplitFixedPanel)
            End Get
            Set(value As SplitFixedPanel)
                Split.FixedPanel = CType(value, FixedPanel)
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return _collapsed
            End Get
            Set(value As Boolean)
                _collapsed = value
                Split.Panel1Collapsed = value AndAlso CollapsePanel = SplitCollapsePanel.Panel1
                Split.Panel2Collapsed = value AndAlso CollapsePanel = SplitCollapsePanel.Panel2
            End Set
        End Property

        Public ReadOnly Property IsPanelCollapsed As Boolean
            Get
                Return Split.Panel1Collapsed OrElse Split.Panel2Collapsed
            End Get
        End Property

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            If _position > 0 Then SplitterPosition = _position : _position = -1
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
