' Stand-in for DevExpress.Utils.ImageCollectionStreamer: the images of an ImageCollection as read from a resource.
Namespace DevExpress.Utils
    <Serializable>
    Public Class ImageCollectionStreamer
        Public Property Images As New List(Of Image)
    End Class
End Namespace
