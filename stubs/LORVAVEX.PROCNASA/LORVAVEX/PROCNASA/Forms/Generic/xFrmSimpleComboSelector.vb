' Stand-in for the maker's dialog LORVAVEX.PROCNASA.Forms.Generic.xFrmSimpleComboSelector: pick one item of a list.
Imports DevExpress.XtraEditors

Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public Class xFrmSimpleComboSelector
        Inherits xFrmSimpleSelectorBase

        Public ReadOnly Property ComboBoxEdit As ComboBoxEdit

        Public Sub New()
            Me.New(New ComboBoxEdit())
        End Sub

        Private Sub New(Editor As ComboBoxEdit)
            MyBase.New(Editor, 26)
            _ComboBoxEdit = Editor
        End Sub
    End Class
End Namespace
