' Stands in for the maker's framework base form LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1: a working form with the flags
' bStart/bEnableEvents its screens test.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class MinetraBaseXtraForm1
        Inherits DevExpress.XtraEditors.XtraForm

        Public bStart As Boolean = True
        Public bEnableEvents As Boolean = True
    End Class
End Namespace
