' Stand-in for DevExpress.XtraLayout.BaseLayoutItem: a cell of a LayoutControl, placed at Location/Size inside its group,
' with an optional caption; Visibility Never hides it.
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout
    Public Class BaseLayoutItem
        Inherits System.ComponentModel.Component
        Implements System.ComponentModel.ISupportInitialize

        Private _visibility As LayoutVisibility = LayoutVisibility.Always
        Private _text As String = ""
        Public Property Name As String
        ''' <summary>
        ''' Setting Location or Size, and so Width or Height, does not call OnChanged, unlike Text
        ''' and Visibility. The control is not laid out again until something else triggers it,
        ''' whereas DevExpress updates the layout when an item is moved or resized.
        ''' </summary>
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property TextLocation As DevExpress.Utils.Locations
        Public Property TextAlignMode As TextAlignModeItem
        Public Property TextToControlDistance As Integer = 5
        Public Property CustomizationFormText As String
        Public Property AllowHotTrack As Boolean
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property Padding As Padding
        Public Property Tag As Object
        Public Property Parent As LayoutControlGroup
        Public ReadOnly Property AppearanceItemCaption As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                OnChanged()
            End Set
        End Property

        Public Property Visibility As LayoutVisibility
            Get
                Return _visibility
            End Get
            Set(value As LayoutVisibility)
                _visibility = value
                OnChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return IsShown
            End Get
            Set(value As Boolean)
                Visibility = If(value, LayoutVisibility.Always, LayoutVisibility.Never)
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Size.Width
            End Get
            Set(value As Integer)
                Size = New Size(value, Size.Height)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return Size.Height
            End Get
            Set(value As Integer)
                Size = New Size(Size.Width, value)
            End Set
        End Property

        Friend ReadOnly Property IsShown As Boolean
            Get
                Return _visibility = LayoutVisibility.Always OrElse _visibility = LayoutVisibility.OnlyInRuntime
            End Get
        End Property

        Protected Sub OnChanged()
            NotifyChanged()
        End Sub

        ''' <summary>Asks the owning LayoutControl to place its items again.</summary>
        Friend Overridable Sub NotifyChanged()
            Parent?.NotifyChanged()
        End Sub

        ''' <summary>Places this item's control (if any) within the given bounds; returns caption and bounds for painting.</summary>
        Friend Overridable Sub Arrange(bounds As Rectangle, shown As Boolean, captions As List(Of Tuple(Of String, Rectangle)), owner As Control)
            If shown AndAlso TextVisible AndAlso _text <> "" Then captions.Add(Tuple.Create(_text, bounds))
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
