' Stand-in for the maker's dialog LORVAVEX.PROCNASA.Forms.Generic.xFrmSimpleLookUpSelector: pick one value from a look-up.
Imports DevExpress.XtraEditors

Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public Class xFrmSimpleLookUpSelector
        Inherits xFrmSimpleSelectorBase

        Public ReadOnly Property LookUpEdit As LookUpEdit

        Public Sub New()
            Me.New(New LookUpEdit())
        End Sub

        Private Sub New(Editor As LookUpEdit)
            MyBase.New(Editor, 26)
            _LookUpEdit = Editor
        End Sub
    End Class
End Namespace
