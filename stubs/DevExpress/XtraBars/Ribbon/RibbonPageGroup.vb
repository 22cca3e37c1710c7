' Stand-in for DevExpress.XtraBars.Ribbon.RibbonPageGroup: a captioned group of item links on a ribbon page.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonPageGroup
        Inherits System.ComponentModel.Component

        Private _visible As Boolean = True
        Private _text As String = ""
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection()
        Public Property Name As String
        ''' <summary>
        ''' Held only; no caption button is drawn here, unlike DevExpress, which shows one by
        ''' default.
        ''' </summary>
        Public Property ShowCaptionButton As Boolean = True
        Public Property Alignment As Object
        Public Property State As Object
        Public Property Tag As Object
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler ItemLinks.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = text
        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class
End Namespace
