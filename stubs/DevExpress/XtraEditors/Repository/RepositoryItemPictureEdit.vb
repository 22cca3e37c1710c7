' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit: settings of an image editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Public Property SizeMode As Controls.PictureSizeMode = Controls.PictureSizeMode.Clip
        Public Property ShowMenu As Boolean = True
        Public Property PictureAlignment As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property ShowCameraMenuItem As Object
        Public Property ZoomAccelerationFactor As Double = 1
    End Class
End Namespace
