' Stand-in for DevExpress.XtraReports.UI.XRControl: an element of a report band, placed in hundredths of an inch,
' whose properties (Text, Checked...) may be bound to a data field.
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraReports.UI
    Public Class XRControl
        Inherits System.ComponentModel.Component

        Public Property Name As String
        Public Overridable Property Text As String = ""
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property Location As Point
        Public Property Size As Size
        Public Property Padding As PaddingInfo
        Public Property TextAlignment As TextAlignment = TextAlignment.TopLeft
        Public Property Visible As Boolean = True
        Public Property Tag As Object
        Public ReadOnly Property StylePriority As Object = New OptionBag()
        Public ReadOnly Property DataBindings As New XRBindingCollection()
        Public ReadOnly Property Controls As New XRControlCollection()

        ''' <summary>
        ''' Positions are stored as a whole Point and Size, so LocationFloat, SizeF and HeightF
        ''' round fractional values (CInt to nearest, ties to even), where DevExpress keeps the
        ''' fractions.
        ''' </summary>
        Public Property LocationFloat As DevExpress.Utils.PointFloat
            Get
                Return New DevExpress.Utils.PointFloat(Location.X, Location.Y)
            End Get
            Set(value As DevExpress.Utils.PointFloat)
                Location = New Point(CInt(value.X), CInt(value.Y))
            End Set
        End Property

        Public Property SizeF As SizeF
            Get
                Return Size
            End Get
            Set(value As SizeF)
                Size = Size.Round(value)
            End Set
        End Property

        Public Property HeightF As Single
            Get
                Return Height
            End Get
            Set(value As Single)
                Height = CInt(value)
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

        Public Property Width As Integer
            Get
                Return Size.Width
            End Get
            Set(value As Integer)
                Size = New Size(value, Size.Height)
            End Set
        End Property

        ''' <summary>The text this control prints for the given data row (bound fields applied).</summary>
        Friend Overridable Function PrintText(row As Object) As String
            Dim b = DataBindings.FirstOrDefault(Function(x) x.PropertyName = "Text")
            If b Is Nothing OrElse row Is Nothing Then Return Text
            Return b.Format(row)
        End Function
    End Class
End Namespace
