' Stand-in for DevExpress.XtraCharts.Series: a named list of (argument, value) points.
Namespace DevExpress.XtraCharts
    Public Class Series
        Inherits SeriesBase

        Public Property Name As String
        Public ReadOnly Property Points As New List(Of Tuple(Of String, Double))
    End Class
End Namespace
