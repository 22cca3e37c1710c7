' Stand-in for the maker's dialog LORVAVEX.PROCNASA.Forms.Generic.xFrmSimpleMemoEditor: enter a free text.
Imports DevExpress.XtraEditors

Namespace LORVAVEX.PROCNASA.Forms.Generic
    Public Class xFrmSimpleMemoEditor
        Inherits xFrmSimpleSelectorBase

        Public ReadOnly Property MemoEdit1 As MemoEdit

        Public Sub New()
            Me.New(New MemoEdit())
        End Sub

        Private Sub New(Editor As MemoEdit)
            MyBase.New(Editor, 120)
            _MemoEdit1 = Editor
        End Sub
    End Class
End Namespace
