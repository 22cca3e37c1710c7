' Stand-in for DevExpress.XtraEditors.Repository.RepositoryItemRadioGroup: the choices of a radio group.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem

        Public ReadOnly Property Items As New Controls.RadioGroupItemCollection()
        Public Property Columns As Integer
        Public Property GlyphAlignment As DevExpress.Utils.HorzAlignment
    End Class
End Namespace
