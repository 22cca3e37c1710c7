' Stand-in for DevExpress.XtraCharts.Diagram3D: a 3D diagram; the runtime rotation/zoom/scroll switches are held only.
Namespace DevExpress.XtraCharts
    Public Class Diagram3D
        Public Property RuntimeRotation As Boolean
        Public Property RuntimeZooming As Boolean
        Public Property RuntimeScrolling As Boolean
    End Class
End Namespace
