' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit: settings of an image editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Public Property SizeMode As Controls.PictureSizeMode = Controls.PictureSizeMode.Clip
    End Class
End Namespace
