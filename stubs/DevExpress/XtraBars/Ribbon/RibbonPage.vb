' Stand-in for DevExpress.XtraBars.Ribbon.RibbonPage: a tab of the ribbon holding groups of commands.
Namespace DevExpress.XtraBars.Ribbon
    Public Class RibbonPage
        Inherits System.ComponentModel.Component

        Private _visible As Boolean = True
        Private _text As String = ""
        Public ReadOnly Property Groups As New RibbonPageGroupCollection()
        Public Property Name As String
        Public Property Tag As Object
        ''' <summary>
        ''' The tab shows only Text here; DevExpress also draws the page image.
        ''' </summary>
        Public Property Image As Image
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Friend Event Changed As EventHandler
        Private _category As RibbonPageCategory

        ''' <summary>The page's category; a page put in none is in the ribbon's default category (here one of its own).</summary>
        Public ReadOnly Property Category As RibbonPageCategory
            Get
                If _category Is Nothing Then _category = New RibbonPageCategory()
                Return _category
            End Get
        End Property

        Public Sub New()
            AddHandler Groups.Changed, Sub() RaiseEvent Changed(Me, EventArgs.Empty)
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
