' Stand-in for DevExpress.Utils.AppearanceObject: colours, font and text options of an element (held only).
Namespace DevExpress.Utils
    Public Class AppearanceObject
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property Image As Image
        Public ReadOnly Property Options As Object = New OptionBag()
        Public ReadOnly Property TextOptions As Object = New OptionBag()
    End Class
End Namespace
