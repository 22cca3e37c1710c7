' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemProgressBar: range and step of a progress bar.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
        Public Property [Step] As Integer = 10
        Public Property ShowTitle As Boolean
        Public Property ProgressViewStyle As Controls.ProgressViewStyle
        Public Property ProgressAnimationMode As DevExpress.Utils.Drawing.ProgressAnimationMode
    End Class
End Namespace
