' Stand-in for DevExpress.XtraCharts.PointOptions: how point values are written (held only).
Namespace DevExpress.XtraCharts
    Public Class PointOptions
        Public ReadOnly Property ValueNumericOptions As Object = New OptionBag()
    End Class
End Namespace
