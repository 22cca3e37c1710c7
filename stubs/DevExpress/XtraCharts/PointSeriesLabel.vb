' Stand-in for DevExpress.XtraCharts.PointSeriesLabel: point value labels, their connector line and value format (held only).
Namespace DevExpress.XtraCharts
    Public Class PointSeriesLabel
        Inherits SeriesLabelBase
        Implements System.ComponentModel.ISupportInitialize

        Public Property LineVisible As Boolean
        Public Property PointOptions As PointOptions

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
