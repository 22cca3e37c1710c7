' Stand-in for DevExpress.XtraCharts.XYDiagram: a diagram with X and Y axes (axis settings held only).
Namespace DevExpress.XtraCharts
    Public Class XYDiagram
        Public ReadOnly Property AxisX As Object = New OptionBag()
        Public ReadOnly Property AxisY As Object = New OptionBag()
    End Class
End Namespace
