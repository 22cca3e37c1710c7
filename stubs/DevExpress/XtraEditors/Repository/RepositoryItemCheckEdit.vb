' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit: settings of a check box editor.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem

        Public Property Caption As String = ""
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public Property ValueGrayed As Object
        Public Property AllowGrayed As Boolean
        Public Property CheckStyle As Controls.CheckStyles
        Public Property NullStyle As Controls.StyleIndeterminate
        Public Property GlyphAlignment As DevExpress.Utils.HorzAlignment
        Public Property PictureChecked As Image
        Public Property PictureUnchecked As Image
        Public Property PictureGrayed As Image
        Public Property DisplayValueChecked As String
        Public Property DisplayValueUnchecked As String
        Public Property DisplayValueGrayed As String
        Public Property AutoWidth As Boolean
        Public Property ImageIndexChecked As Integer = -1
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public Event CheckedChanged As EventHandler

        Friend Sub RaiseCheckedChanged(sender As Object)
            RaiseEvent CheckedChanged(sender, EventArgs.Empty)
        End Sub
    End Class
End Namespace
