' Stand-in for DevExpress.Utils.PointFloat: a point with single-precision coordinates (report layouts).
Namespace DevExpress.Utils
    Public Structure PointFloat
        Public Property X As Single
        Public Property Y As Single

        Public Sub New(x As Single, y As Single)
            Me.X = x : Me.Y = y
        End Sub
    End Structure
End Namespace
