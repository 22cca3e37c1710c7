' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox: a combo whose items map values to captions.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox

        Public Property SmallImages As Object
        Public Property LargeImages As Object
        Public Property GlyphAlignment As DevExpress.Utils.HorzAlignment
    End Class
End Namespace
